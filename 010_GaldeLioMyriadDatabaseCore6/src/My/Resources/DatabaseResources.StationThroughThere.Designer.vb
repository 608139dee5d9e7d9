Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Public Class DatabaseResources
        
        Public Shared ReadOnly Property StationEnablerExpiryDateColonText() As String
            Get
                Return ResourceManager.GetString("StationEnablerExpiryDateColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationEnablerValidUntilColonText() As String
            Get
                Return ResourceManager.GetString("StationEnablerValidUntilColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationForTrainingText() As String
            Get
                Return ResourceManager.GetString("StationForTrainingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationId0CannotBeChildParentStationText() As String
            Get
                Return ResourceManager.GetString("StationId0CannotBeChildParentStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationId0DoesNotExistText() As String
            Get
                Return ResourceManager.GetString("StationId0DoesNotExistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationIdColonText() As String
            Get
                Return ResourceManager.GetString("StationIdColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationidNotSetText() As String
            Get
                Return ResourceManager.GetString("StationidNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationIdText() As String
            Get
                Return ResourceManager.GetString("StationIdText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationInformationColonText() As String
            Get
                Return ResourceManager.GetString("StationInformationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationInformationReportTitleText() As String
            Get
                Return ResourceManager.GetString("StationInformationReportTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationLogoDisplayedFromGaldeLioWebPlatformText() As String
            Get
                Return ResourceManager.GetString("StationLogoDisplayedFromGaldeLioWebPlatformText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNameLockedCannotBeChangedIfStationLicenseHasBeenAssignedTooltip() As String
            Get
                Return ResourceManager.GetString("StationNameLockedCannotBeChangedIfStationLicenseHasBeenAssignedTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNamePromptText() As String
            Get
                Return ResourceManager.GetString("StationNamePromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotFoundInStorageText() As String
            Get
                Return ResourceManager.GetString("StationNotFoundInStorageText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotFoundText() As String
            Get
                Return ResourceManager.GetString("StationNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationNotOpenText() As String
            Get
                Return ResourceManager.GetString("StationNotOpenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationOptionsColonText() As String
            Get
                Return ResourceManager.GetString("StationOptionsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationPermissionsText() As String
            Get
                Return ResourceManager.GetString("StationPermissionsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationReferenceColonText() As String
            Get
                Return ResourceManager.GetString("StationReferenceColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationReferenceExampleText() As String
            Get
                Return ResourceManager.GetString("StationReferenceExampleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationReferenceValueAlreadyInUseOnValueSoCannotBeUsedText() As String
            Get
                Return ResourceManager.GetString("StationReferenceValueAlreadyInUseOnValueSoCannotBeUsedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationSchedulingInformationText() As String
            Get
                Return ResourceManager.GetString("StationSchedulingInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationsColonText() As String
            Get
                Return ResourceManager.GetString("StationsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationSettingsCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("StationSettingsCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationSettingsMenuText() As String
            Get
                Return ResourceManager.GetString("StationSettingsMenuText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationSettingsText() As String
            Get
                Return ResourceManager.GetString("StationSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationsLocationsText() As String
            Get
                Return ResourceManager.GetString("StationsLocationsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationStraplineTaglineColonText() As String
            Get
                Return ResourceManager.GetString("StationStraplineTaglineColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationToolsColonText() As String
            Get
                Return ResourceManager.GetString("StationToolsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationTypeText() As String
            Get
                Return ResourceManager.GetString("StationTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationWasSuccessfullyDeletedText() As String
            Get
                Return ResourceManager.GetString("StationWasSuccessfullyDeletedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationWithIDValueNotFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationWithIDValueNotFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationWithTheIDValueNotFoundInDatabaseText() As String
            Get
                Return ResourceManager.GetString("StationWithTheIDValueNotFoundInDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StatusNotFoundText() As String
            Get
                Return ResourceManager.GetString("StatusNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Step1ColonText() As String
            Get
                Return ResourceManager.GetString("Step1ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Step2ColonText() As String
            Get
                Return ResourceManager.GetString("Step2ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Step3ColonText() As String
            Get
                Return ResourceManager.GetString("Step3ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Step4ColonText() As String
            Get
                Return ResourceManager.GetString("Step4ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Step4Text() As String
            Get
                Return ResourceManager.GetString("Step4Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StepValueColonText() As String
            Get
                Return ResourceManager.GetString("StepValueColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopAnalysisText() As String
            Get
                Return ResourceManager.GetString("StopAnalysisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopAtEndTooltip() As String
            Get
                Return ResourceManager.GetString("StopAtEndTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Stopped0Text() As String
            Get
                Return ResourceManager.GetString("Stopped0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Stopping0Text() As String
            Get
                Return ResourceManager.GetString("Stopping0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StoppingAnyChildProcessesText() As String
            Get
                Return ResourceManager.GetString("StoppingAnyChildProcessesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StopReportGenerationText() As String
            Get
                Return ResourceManager.GetString("StopReportGenerationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StorageTypeColonText() As String
            Get
                Return ResourceManager.GetString("StorageTypeColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StoringStationSettingsForStationIdInMemoryText() As String
            Get
                Return ResourceManager.GetString("StoringStationSettingsForStationIdInMemoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StretchText() As String
            Get
                Return ResourceManager.GetString("StretchText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StructuredAdvancedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("StructuredAdvancedWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StructuredEmptyWithBracketsText() As String
            Get
                Return ResourceManager.GetString("StructuredEmptyWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StyleEtcNamesText() As String
            Get
                Return ResourceManager.GetString("StyleEtcNamesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuccessfullyDeletedValueText() As String
            Get
                Return ResourceManager.GetString("SuccessfullyDeletedValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuitableAudioEditorCouldNotBeFoundAutomaticallyText() As String
            Get
                Return ResourceManager.GetString("SuitableAudioEditorCouldNotBeFoundAutomaticallyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SummaryUpperText() As String
            Get
                Return ResourceManager.GetString("SummaryUpperText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SummaryWhatInformationWillBeWrittenToMediaItemsText() As String
            Get
                Return ResourceManager.GetString("SummaryWhatInformationWillBeWrittenToMediaItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SummaryWhatWillBeImportedText() As String
            Get
                Return ResourceManager.GetString("SummaryWhatWillBeImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SuppliedLogItemsWouldNotResultInAnythingToMixNoTracksHaveAnyDurationText() As String
            Get
                Return ResourceManager.GetString("SuppliedLogItemsWouldNotResultInAnythingToMixNoTracksHaveAnyDurationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SureYouWantToClearNumberTimesThisItemHasBeenScheduledIn0CategoryForStation1Text() As String
            Get
                Return ResourceManager.GetString("SureYouWantToClearNumberTimesThisItemHasBeenScheduledIn0CategoryForStation1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwapsArtistDescriptionText() As String
            Get
                Return ResourceManager.GetString("SwapsArtistDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwapsTitleArtistText() As String
            Get
                Return ResourceManager.GetString("SwapsTitleArtistText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SweeperTooltip() As String
            Get
                Return ResourceManager.GetString("SweeperTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SweepOverIntroTooltip() As String
            Get
                Return ResourceManager.GetString("SweepOverIntroTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SweepText() As String
            Get
                Return ResourceManager.GetString("SweepText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SwitchToTimeViewText() As String
            Get
                Return ResourceManager.GetString("SwitchToTimeViewText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SysAdminSetupExtraSecurityNeedOneTimePinText() As String
            Get
                Return ResourceManager.GetString("SysAdminSetupExtraSecurityNeedOneTimePinText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TableNameText() As String
            Get
                Return ResourceManager.GetString("TableNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagAttributesText() As String
            Get
                Return ResourceManager.GetString("TagAttributesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagAutomotiveText() As String
            Get
                Return ResourceManager.GetString("TagAutomotiveText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagBuildingServicesText() As String
            Get
                Return ResourceManager.GetString("TagBuildingServicesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagEntertainmentText() As String
            Get
                Return ResourceManager.GetString("TagEntertainmentText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagFinancialServicesText() As String
            Get
                Return ResourceManager.GetString("TagFinancialServicesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagFoodDrinkText() As String
            Get
                Return ResourceManager.GetString("TagFoodDrinkText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagInsuranceText() As String
            Get
                Return ResourceManager.GetString("TagInsuranceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagLocalServicesText() As String
            Get
                Return ResourceManager.GetString("TagLocalServicesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagNamesForUploadUpTo5TagsCanBeProvidedText() As String
            Get
                Return ResourceManager.GetString("TagNamesForUploadUpTo5TagsCanBeProvidedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Tags15ColonText() As String
            Get
                Return ResourceManager.GetString("Tags15ColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagsColonText() As String
            Get
                Return ResourceManager.GetString("TagsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TagShoppingText() As String
            Get
                Return ResourceManager.GetString("TagShoppingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TakeControlWhenStartingTheLogPlayingText() As String
            Get
                Return ResourceManager.GetString("TakeControlWhenStartingTheLogPlayingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TakingOnAirControlText() As String
            Get
                Return ResourceManager.GetString("TakingOnAirControlText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskfactoryDidNotReturnValidMyriadTaskFor0SoDeScheduling1Text() As String
            Get
                Return ResourceManager.GetString("TaskfactoryDidNotReturnValidMyriadTaskFor0SoDeScheduling1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskNotFoundText() As String
            Get
                Return ResourceManager.GetString("TaskNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskSchedulerNotRunningText() As String
            Get
                Return ResourceManager.GetString("TaskSchedulerNotRunningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskStillRunningText() As String
            Get
                Return ResourceManager.GetString("TaskStillRunningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TasksWithBracketsText() As String
            Get
                Return ResourceManager.GetString("TasksWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskTitleText() As String
            Get
                Return ResourceManager.GetString("TaskTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TaskTypeText() As String
            Get
                Return ResourceManager.GetString("TaskTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TemporaryFolderToUnpackMediaPackIntoCouldNotBeCreatedText() As String
            Get
                Return ResourceManager.GetString("TemporaryFolderToUnpackMediaPackIntoCouldNotBeCreatedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestdatabaseconnectionFailedText() As String
            Get
                Return ResourceManager.GetString("TestdatabaseconnectionFailedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestedRejectedText() As String
            Get
                Return ResourceManager.GetString("TestedRejectedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestingConnectionToDatabaseServerEllipsisText() As String
            Get
                Return ResourceManager.GetString("TestingConnectionToDatabaseServerEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestingDirectorySqlConnectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("TestingDirectorySqlConnectionEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestingSqlConnectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("TestingSqlConnectionEllipsisText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestRemoteConnectionToColonText() As String
            Get
                Return ResourceManager.GetString("TestRemoteConnectionToColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TestSqlConnectionSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("TestSqlConnectionSettingsTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextColourForMediaItemText() As String
            Get
                Return ResourceManager.GetString("TextColourForMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TextColourText() As String
            Get
                Return ResourceManager.GetString("TextColourText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThatItemCurrentlyPreventedFromBeingScheduledSoCannotBeAddedToDeckText() As String
            Get
                Return ResourceManager.GetString("ThatItemCurrentlyPreventedFromBeingScheduledSoCannotBeAddedToDeckText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThatItemWasNotFoundInDeckText() As String
            Get
                Return ResourceManager.GetString("ThatItemWasNotFoundInDeckText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThatNotValidPacketReferenceText() As String
            Get
                Return ResourceManager.GetString("ThatNotValidPacketReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheClockWasSuccesfullyExportedToItemText() As String
            Get
                Return ResourceManager.GetString("TheClockWasSuccesfullyExportedToItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheDestinationMediaAttributeForSource0IsNotSetText() As String
            Get
                Return ResourceManager.GetString("TheDestinationMediaAttributeForSource0IsNotSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheEndMediaIdIsInvalidWarningText() As String
            Get
                Return ResourceManager.GetString("TheEndMediaIdIsInvalidWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TheMAirListDatabaseContainsValuesInTheSourceAttribute0EG1ThatCannotBeConvertedToTheDataTypeOfTheSelectedDestinationMediaField2344PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText() As String
            Get
                Return ResourceManager.GetString("TheMAirListDatabaseContainsValuesInTheSourceAttribute0EG1ThatCannotBeConvertedToTheDa" & _
                        "taTypeOfTheSelectedDestinationMediaField2344PleaseEitherChangeTheMappingOrCorrec" & _
                        "tTheDataInTheMAirListDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyClockCalledValueForThisStationYouMustGiveThisClockUniqueNameText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyClockCalledValueForThisStationYouMustGiveThisClockUniqueNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyClockCalledValueSoWillNotBeImportedDoYouWantToContinueWithProcessQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyClockCalledValueSoWillNotBeImportedDoYouWantToContinueWithProcessQuestionT" & _
                        "ext", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyDifferentArtistGroupInDatabaseWithTitle0Text() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyDifferentArtistGroupInDatabaseWithTitle0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyDifferentArtistInDatabaseWithName0Text() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyDifferentArtistInDatabaseWithName0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyDifferentItemTitleInDatabaseWithTitle0Text() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyDifferentItemTitleInDatabaseWithTitle0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyLayoutWithFilename0AreYouSureYouWantToOverwriteItQuestionText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyLayoutWithFilename0AreYouSureYouWantToOverwriteItQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAlreadyStationWithStationIdValueText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyStationWithStationIdValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoArtistGroupCollectionsAvailableAtPresentPleaseWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoArtistGroupCollectionsAvailableAtPresentPleaseWaitFewMinutesTryAgainText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoArtistGroupsToUploadText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoArtistGroupsToUploadText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoAvailableMediaIdsInMyriadToImportTheseTracksText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoAvailableMediaIdsInMyriadToImportTheseTracksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoCategoriesOrAttributesInThisIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoriesOrAttributesInThisIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoCategoriesOrAttributesToImportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoriesOrAttributesToImportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoCategoriesOrOtherAttributesSetInSourceStationSoThereNothingToCopyText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoriesOrOtherAttributesSetInSourceStationSoThereNothingToCopyText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoClocksInThisPlayitLiveDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoClocksInThisPlayitLiveDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoClocksOrClockAssignmentSetsInThisIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoClocksOrClockAssignmentSetsInThisIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoEmptyItemsIn0DatabaseRangesAllocatedForThatTypeItemText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoEmptyItemsIn0DatabaseRangesAllocatedForThatTypeItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoFacebookPagesThatYouHavePermissionsToPostToText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoFacebookPagesThatYouHavePermissionsToPostToText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsInLogWhichCanBeAddedToThisMultitrackSessionFileText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsInLogWhichCanBeAddedToThisMultitrackSessionFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsThatCanBeIncludedInAnAdobeAuditionSessionFileMediaForAudioWasNotFoundText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsThatCanBeIncludedInAnAdobeAuditionSessionFileMediaForAudioWasNotFoundTe" & _
                        "xt", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsThatCanBeIncludedInAnAudacitySessionFileMediaForAudioWasNotFoundText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsThatCanBeIncludedInAnAudacitySessionFileMediaForAudioWasNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsThatCanBeIncludedInHindenburgSessionFileMediaForAudioWasNotFoundText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsThatCanBeIncludedInHindenburgSessionFileMediaForAudioWasNotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoItemsWithTitleArtistThatCanBeCheckedForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsWithTitleArtistThatCanBeCheckedForDuplicatesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoLogItemsThatCanBeExportedToAudacityText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoLogItemsThatCanBeExportedToAudacityText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoLogItemsToExportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoLogItemsToExportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoMatchingAttributesInSelectedStationText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoMatchingAttributesInSelectedStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoOptionsForThisTaskTypeText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoOptionsForThisTaskTypeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoRcsSelectorDatabasesOnThisSqlServerText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoRcsSelectorDatabasesOnThisSqlServerText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoResultsToPrintText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoResultsToPrintText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoSplitGroupsInDatabaseToDisplayText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSplitGroupsInDatabaseToDisplayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoSuitableRemotesConfiguredInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSuitableRemotesConfiguredInDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNoSystemPromptsAvailableAtPresentPleaseWaitFewMinutesTryAgainText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSystemPromptsAvailableAtPresentPleaseWaitFewMinutesTryAgainText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreNotEnoughAvailableMediaIdsInMyriadToImportTheseTracksText() As String
            Get
                Return ResourceManager.GetString("ThereAreNotEnoughAvailableMediaIdsInMyriadToImportTheseTracksText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueLinksInMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueLinksInMusic1DatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueLinksInIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueLinksInIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueLinksInRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueLinksInRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueSongsInMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueSongsInMusic1DatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueSongsInIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueSongsInIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereAreValueSongsInRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreValueSongsInRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereIsAlreadyValueCalledValueText() As String
            Get
                Return ResourceManager.GetString("ThereIsAlreadyValueCalledValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereIsAProblemWithYourSettingsText() As String
            Get
                Return ResourceManager.GetString("ThereIsAProblemWithYourSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereIsCurrentlyNoOpenStationText() As String
            Get
                Return ResourceManager.GetString("ThereIsCurrentlyNoOpenStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereIsNoMyriadDatabaseOpenWarningText() As String
            Get
                Return ResourceManager.GetString("ThereIsNoMyriadDatabaseOpenWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNoClockSpecifiedFor0InClockAssignmentGridText() As String
            Get
                Return ResourceManager.GetString("ThereNoClockSpecifiedFor0InClockAssignmentGridText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNoLogOrDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereNoLogOrDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText() As String
            Get
                Return ResourceManager.GetString("ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNothingToImportEitherBecauseNoneMediaFilesCouldBeFoundOrStatusInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("ThereNothingToImportEitherBecauseNoneMediaFilesCouldBeFoundOrStatusInvalidErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNothingToUpdateCheckStatusColumnForReasonAnItemWillNotUpdateText() As String
            Get
                Return ResourceManager.GetString("ThereNothingToUpdateCheckStatusColumnForReasonAnItemWillNotUpdateText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNoValidPreviousVersionMediaItemIn0Text() As String
            Get
                Return ResourceManager.GetString("ThereNoValidPreviousVersionMediaItemIn0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereNoValidPreviousVersionMediaItemOrMetadataIn0Text() As String
            Get
                Return ResourceManager.GetString("ThereNoValidPreviousVersionMediaItemOrMetadataIn0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasAnProblemExportingMediaItemsToFileValueItemsCouldNotBeWrittenText() As String
            Get
                Return ResourceManager.GetString("ThereWasAnProblemExportingMediaItemsToFileValueItemsCouldNotBeWrittenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasAProblemExportingAdvertsToTheFileAllErrorsText() As String
            Get
                Return ResourceManager.GetString("ThereWasAProblemExportingAdvertsToTheFileAllErrorsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasAProblemExportingAdvertsToTheFileSomeErrorsText() As String
            Get
                Return ResourceManager.GetString("ThereWasAProblemExportingAdvertsToTheFileSomeErrorsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemCreatingPreviewForMediaItemText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemCreatingPreviewForMediaItemText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemReadingYourExistingContributionInformationFromWebServiceText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemReadingYourExistingContributionInformationFromWebServiceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemUpdatingAdvertInformationForMediaItem01223Text() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingAdvertInformationForMediaItem01223Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemUpdatingMediaItem01223Text() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingMediaItem01223Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemUpdatingMediaItem01ErrorsDescriptionWasReportedAs223224Text() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingMediaItem01ErrorsDescriptionWasReportedAs223224Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWasProblemUpdatingMediaItemDescriptionReportedAsColonText() As String
            Get
                Return ResourceManager.GetString("ThereWasProblemUpdatingMediaItemDescriptionReportedAsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWereNoArtistGroupsFoundInThatCollectionText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoArtistGroupsFoundInThatCollectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWereNoAssignmentsFoundInFileText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoAssignmentsFoundInFileText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWereNoClockAssignmentSetsFoundInDatabaseSoSchedulingCouldNotContinueText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoClockAssignmentSetsFoundInDatabaseSoSchedulingCouldNotContinueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
