Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property UseSpecificTemporaryFileLocationForMediaEditorFilesColonText() As String
            Get
                Return ResourceManager.GetString("UseSpecificTemporaryFileLocationForMediaEditorFilesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSpecificTempoTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificTempoTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSpecificTextureTooltip() As String
            Get
                Return ResourceManager.GetString("UseSpecificTextureTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSpecificTypeText() As String
            Get
                Return ResourceManager.GetString("UseSpecificTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSslTlsText() As String
            Get
                Return ResourceManager.GetString("UseSslTlsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseStationDefaultParenthesesText() As String
            Get
                Return ResourceManager.GetString("UseStationDefaultParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseTailMediaItemColonText() As String
            Get
                Return ResourceManager.GetString("UseTailMediaItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseTheDatabaseRangesForTheItemTypeText() As String
            Get
                Return ResourceManager.GetString("UseTheDatabaseRangesForTheItemTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseTheDatabaseSettingsToDetermineTheNormalisationTypeText() As String
            Get
                Return ResourceManager.GetString("UseTheDatabaseSettingsToDetermineTheNormalisationTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseTheMyriadDatabaseToKeepTrackOfWhichComputerIsOnAirText() As String
            Get
                Return ResourceManager.GetString("UseTheMyriadDatabaseToKeepTrackOfWhichComputerIsOnAirText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsingAnEvaluationLicenseWithAllMyriadScheduleProFeaturesEnabledParenthesesText() As String
            Get
                Return ResourceManager.GetString("UsingAnEvaluationLicenseWithAllMyriadScheduleProFeaturesEnabledParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsingDefaultAzureDetailsText() As String
            Get
                Return ResourceManager.GetString("UsingDefaultAzureDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValidatingDataLocationEllipsisText() As String
            Get
                Return ResourceManager.GetString("ValidatingDataLocationEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValidatingMixcloudCredentialsText() As String
            Get
                Return ResourceManager.GetString("ValidatingMixcloudCredentialsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValidationResultValueText() As String
            Get
                Return ResourceManager.GetString("ValidationResultValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value012Duration3Text() As String
            Get
                Return ResourceManager.GetString("Value012Duration3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0Duration1Text() As String
            Get
                Return ResourceManager.GetString("Value0Duration1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0MediaFileNotFoundText() As String
            Get
                Return ResourceManager.GetString("Value0MediaFileNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0NotValidBoundMediaIdText() As String
            Get
                Return ResourceManager.GetString("Value0NotValidBoundMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0NotValidBoundMediaPositionText() As String
            Get
                Return ResourceManager.GetString("Value0NotValidBoundMediaPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value12InStationContainsItemsSoMustHaveDescriptionDoYouWantToBeReCreatedAutomaticallyQuestionText() As String
            Get
                Return ResourceManager.GetString("Value12InStationContainsItemsSoMustHaveDescriptionDoYouWantToBeReCreatedAutomaticallyQ" &
                        "uestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value1LastPlaysText() As String
            Get
                Return ResourceManager.GetString("Value1LastPlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertsText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertsValueSelectedText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertsValueSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertsWereText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertsWereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertValueSelectedText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertValueSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAdvertWasText() As String
            Get
                Return ResourceManager.GetString("ValueAdvertWasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAgoText() As String
            Get
                Return ResourceManager.GetString("ValueAgoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyAssignedTo2CategoriesSoCannotBeAddedToThisOneAsWellText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyAssignedTo2CategoriesSoCannotBeAddedToThisOneAsWellText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInAnotherPacketInDifferentCategorySoCannotBeMovedText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInAnotherPacketInDifferentCategorySoCannotBeMovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInListAttributesToAddToThisItemText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListAttributesToAddToThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInListAttributesToRemoveFromThisItemText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListAttributesToRemoveFromThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInListOfRequiredAttributesText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListOfRequiredAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInListOfSourceCategoriesText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListOfSourceCategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueBreakItemsRemovedText() As String
            Get
                Return ResourceManager.GetString("ValueBreakItemsRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueBreaksText() As String
            Get
                Return ResourceManager.GetString("ValueBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueBreakText() As String
            Get
                Return ResourceManager.GetString("ValueBreakText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCategory12WeightingColon3Text() As String
            Get
                Return ResourceManager.GetString("ValueCategory12WeightingColon3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCategory1NotFoundText() As String
            Get
                Return ResourceManager.GetString("ValueCategory1NotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCategory1WeightingColon2Text() As String
            Get
                Return ResourceManager.GetString("ValueCategory1WeightingColon2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCategoryKicks() As String
            Get
                Return ResourceManager.GetString("ValueCategoryKicks", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCategoryKicksShufflesText() As String
            Get
                Return ResourceManager.GetString("ValueCategoryKicksShufflesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueClockAssignmentSetsWereImportedText() As String
            Get
                Return ResourceManager.GetString("ValueClockAssignmentSetsWereImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueClockRulesAndValueGlobalRulesText() As String
            Get
                Return ResourceManager.GetString("ValueClockRulesAndValueGlobalRulesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueClocksWereImportedFromPlayitLiveDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueClocksWereImportedFromPlayitLiveDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueClocksWereImportedText() As String
            Get
                Return ResourceManager.GetString("ValueClocksWereImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueColonText() As String
            Get
                Return ResourceManager.GetString("ValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCopyWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueCopyWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCouldNotBeImportedBecause1Text() As String
            Get
                Return ResourceManager.GetString("ValueCouldNotBeImportedBecause1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueDaysAheadText() As String
            Get
                Return ResourceManager.GetString("ValueDaysAheadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueDaysPriorText() As String
            Get
                Return ResourceManager.GetString("ValueDaysPriorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueEntriesHaveBeenClearedFromChangedMediaInfoInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueEntriesHaveBeenClearedFromChangedMediaInfoInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueEntriesHaveBeenClearedFromDeletedMediaInfoInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueEntriesHaveBeenClearedFromDeletedMediaInfoInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueErrorsInValueItemsAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueErrorsInValueItemsAppendedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueExistsSoRemovingToOverwriteWithNewHourFromFileText() As String
            Get
                Return ResourceManager.GetString("ValueExistsSoRemovingToOverwriteWithNewHourFromFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueFutureMovesText() As String
            Get
                Return ResourceManager.GetString("ValueFutureMovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHasAdvert3From2For0Text() As String
            Get
                Return ResourceManager.GetString("ValueHasAdvert3From2For0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHasGroupMemberScheduledAtColon1Text() As String
            Get
                Return ResourceManager.GetString("ValueHasGroupMemberScheduledAtColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHasRemovedLogHoursFrom0To1For2Text() As String
            Get
                Return ResourceManager.GetString("ValueHasRemovedLogHoursFrom0To1For2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHourFromAdvertLogValueText() As String
            Get
                Return ResourceManager.GetString("ValueHourFromAdvertLogValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHoursAheadText() As String
            Get
                Return ResourceManager.GetString("ValueHoursAheadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHoursPriorText() As String
            Get
                Return ResourceManager.GetString("ValueHoursPriorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueImportedFromColon1Text() As String
            Get
                Return ResourceManager.GetString("ValueImportedFromColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueInBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueInBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueInPacketSoCannotBeMovedToNewCategoryYouNeedToRemoveFromPacketFirstText() As String
            Get
                Return ResourceManager.GetString("ValueInPacketSoCannotBeMovedToNewCategoryYouNeedToRemoveFromPacketFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueInValueHyphenText() As String
            Get
                Return ResourceManager.GetString("ValueInValueHyphenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueIsNotRecognisedScheduleElementTypeText() As String
            Get
                Return ResourceManager.GetString("ValueIsNotRecognisedScheduleElementTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsHadError12Text() As String
            Get
                Return ResourceManager.GetString("ValueItemsHadError12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWillBeOverwrittenAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillBeOverwrittenAppendedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWillImportText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWillNotImportAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillNotImportAppendedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueKicksAndShufflesText() As String
            Get
                Return ResourceManager.GetString("ValueKicksAndShufflesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueLinesWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueLinesWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueLoggedInText() As String
            Get
                Return ResourceManager.GetString("ValueLoggedInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMergedInto12Text() As String
            Get
                Return ResourceManager.GetString("ValueMergedInto12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNeedsStationEnablerCodeBeforeCanBeOpenedInMyriadScheduleText() As String
            Get
                Return ResourceManager.GetString("ValueNeedsStationEnablerCodeBeforeCanBeOpenedInMyriadScheduleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNegativeVotesStringFormatText() As String
            Get
                Return ResourceManager.GetString("ValueNegativeVotesStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNoAssignmentClockReference1Text() As String
            Get
                Return ResourceManager.GetString("ValueNoAssignmentClockReference1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNoAssignmentText() As String
            Get
                Return ResourceManager.GetString("ValueNoAssignmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNotAValueSoCannotBeAddedToThisPacketText() As String
            Get
                Return ResourceManager.GetString("ValueNotAValueSoCannotBeAddedToThisPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNotValidTransportFileText() As String
            Get
                Return ResourceManager.GetString("ValueNotValidTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOfCountClockAssignmentSetsDidNotImportText() As String
            Get
                Return ResourceManager.GetString("ValueOfCountClockAssignmentSetsDidNotImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOfCountClocksDidNotImportText() As String
            Get
                Return ResourceManager.GetString("ValueOfCountClocksDidNotImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOfCountClocksInPlayitLiveDatabaseWereImportedText() As String
            Get
                Return ResourceManager.GetString("ValueOfCountClocksInPlayitLiveDatabaseWereImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOldDeletedItemsHaveBeenRemovedFromMediawallInDatabaseText() As String
            Get
                Return ResourceManager.GetString("ValueOldDeletedItemsHaveBeenRemovedFromMediawallInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOverallScoreStringFormatText() As String
            Get
                Return ResourceManager.GetString("ValueOverallScoreStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValuePositiveVotesStringFormatText() As String
            Get
                Return ResourceManager.GetString("ValuePositiveVotesStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueRegisteringForOcpstation1Text() As String
            Get
                Return ResourceManager.GetString("ValueRegisteringForOcpstation1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueReportResultsText() As String
            Get
                Return ResourceManager.GetString("ValueReportResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueRunningCommandlineWithParams1Text() As String
            Get
                Return ResourceManager.GetString("ValueRunningCommandlineWithParams1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSchedulingBreaksStageRangesText() As String
            Get
                Return ResourceManager.GetString("ValueSchedulingBreaksStageRangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSchedulingBreaksStageValueText() As String
            Get
                Return ResourceManager.GetString("ValueSchedulingBreaksStageValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSchedulingBreaksText() As String
            Get
                Return ResourceManager.GetString("ValueSchedulingBreaksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSecondaryCategory1NotFoundText() As String
            Get
                Return ResourceManager.GetString("ValueSecondaryCategory1NotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSelectedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ValueSelectedWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSetAsDefaultYouDeleteThisThenYouMustSelectNewDefaultOrMyriadScheduleMayNotScheduleAsExpectedQuestionText() As String
            Get
                Return ResourceManager.GetString("ValueSetAsDefaultYouDeleteThisThenYouMustSelectNewDefaultOrMyriadScheduleMayNotSchedu" &
                        "leAsExpectedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSplitPlaybackText() As String
            Get
                Return ResourceManager.GetString("ValueSplitPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueStartedText() As String
            Get
                Return ResourceManager.GetString("ValueStartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueStationPlaybackPrefixText() As String
            Get
                Return ResourceManager.GetString("ValueStationPlaybackPrefixText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueThisNotSupportedExportFormatText() As String
            Get
                Return ResourceManager.GetString("ValueThisNotSupportedExportFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueValueTheFileWasNotCreatedText() As String
            Get
                Return ResourceManager.GetString("ValueValueTheFileWasNotCreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueVs1LastPlaysText() As String
            Get
                Return ResourceManager.GetString("ValueVs1LastPlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VersionText() As String
            Get
                Return ResourceManager.GetString("VersionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewDateGenreFailedText() As String
            Get
                Return ResourceManager.GetString("ViewDateGenreFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewPlayLogsText() As String
            Get
                Return ResourceManager.GetString("ViewPlayLogsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewPlaysText() As String
            Get
                Return ResourceManager.GetString("ViewPlaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewReleaseFailedText() As String
            Get
                Return ResourceManager.GetString("ViewReleaseFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewTheTestedRejectedItemsForThisItemText() As String
            Get
                Return ResourceManager.GetString("ViewTheTestedRejectedItemsForThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewTypeHeaderText() As String
            Get
                Return ResourceManager.GetString("ViewTypeHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VirtualCategorySelectionCriteriaText() As String
            Get
                Return ResourceManager.GetString("VirtualCategorySelectionCriteriaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceLinksText() As String
            Get
                Return ResourceManager.GetString("VoiceLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VotingUpperText() As String
            Get
                Return ResourceManager.GetString("VotingUpperText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Waiting0SecondsForDatabase1ToBeCreatedElsewhereText() As String
            Get
                Return ResourceManager.GetString("Waiting0SecondsForDatabase1ToBeCreatedElsewhereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Waiting0SecondsForDatabase1ToFinishBeingInitialisedElsewhereText() As String
            Get
                Return ResourceManager.GetString("Waiting0SecondsForDatabase1ToFinishBeingInitialisedElsewhereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaitingForASelectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("WaitingForASelectionEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningHourValueHasBeenEditedAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningHourValueHasBeenEditedAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningTheOptionToForceNonScheduledAdvertsIntoBreaksIsEnabledInStationSettingsSchedulerThisMayResultInAdvertsBeingScheduledIntoBreaksCausingConflictsText() As String
            Get
                Return ResourceManager.GetString("WarningTheOptionToForceNonScheduledAdvertsIntoBreaksIsEnabledInStationSettingsSchedule" &
                        "rThisMayResultInAdvertsBeingScheduledIntoBreaksCausingConflictsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYouAreCurrentlyRunningOlderV5ReleaseMyriadAnywhereTunnelServiceNeedToUpgradeText() As String
            Get
                Return ResourceManager.GetString("WarningYouAreCurrentlyRunningOlderV5ReleaseMyriadAnywhereTunnelServiceNeedToUpgradeTex" &
                        "t", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYouHaveNotSelectedAnySongCategoriesToUseAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningYouHaveNotSelectedAnySongCategoriesToUseAreYouSureYouWantToContinueQuestionText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WarningYouHaveNotSetMinimumTotalDurationSoYouWillLikelyOnlyGetSingleItemAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningYouHaveNotSetMinimumTotalDurationSoYouWillLikelyOnlyGetSingleItemAreYouSureYouW" &
                        "antToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WayThatGuidInformationStoredOnMediawallHasChangedInfoText() As String
            Get
                Return ResourceManager.GetString("WayThatGuidInformationStoredOnMediawallHasChangedInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherIssueText() As String
            Get
                Return ResourceManager.GetString("WeatherIssueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherReportCouldNotBeCreatedFrom0Text() As String
            Get
                Return ResourceManager.GetString("WeatherReportCouldNotBeCreatedFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeatherRequestToServerReturnedStatusCode01Text() As String
            Get
                Return ResourceManager.GetString("WeatherRequestToServerReturnedStatusCode01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WeightingText() As String
            Get
                Return ResourceManager.GetString("WeightingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatAddressPortToConnectToWithExamplePromptText() As String
            Get
                Return ResourceManager.GetString("WhatAddressPortToConnectToWithExamplePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDateRangeDoYouWantAdvertBreaksToBeReImportedForQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDateRangeDoYouWantAdvertBreaksToBeReImportedForQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDateRangeDoYouWantToLookInForThisItemBeingScheduledToPlayQuestion() As String
            Get
                Return ResourceManager.GetString("WhatDateRangeDoYouWantToLookInForThisItemBeingScheduledToPlayQuestion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantToCallThisCopyQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisCopyQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatDoYouWantToCallThisPresetQuestion() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisPresetQuestion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatIsGaldeLioBrandIdNumberIncludingPrefixQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatIsGaldeLioBrandIdNumberIncludingPrefixQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenAnotherComputerRequestsOnAirControlColonText() As String
            Get
                Return ResourceManager.GetString("WhenAnotherComputerRequestsOnAirControlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenCopyingLogToSameStationDestinationTimePeriodCannotIntersectWithSourceTimePeriodText() As String
            Get
                Return ResourceManager.GetString("WhenCopyingLogToSameStationDestinationTimePeriodCannotIntersectWithSourceTimePeriodText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenItemUsedInAnAutofadeHourColonText() As String
            Get
                Return ResourceManager.GetString("WhenItemUsedInAnAutofadeHourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenSpecificTimeScheduledColonText() As String
            Get
                Return ResourceManager.GetString("WhenSpecificTimeScheduledColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenStartingMyriadOrLoggingInOutColonText() As String
            Get
                Return ResourceManager.GetString("WhenStartingMyriadOrLoggingInOutColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenStationConnectedToParentThenCertainActionsAreBasedOnParentStationsLogText() As String
            Get
                Return ResourceManager.GetString("WhenStationConnectedToParentThenCertainActionsAreBasedOnParentStationsLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenTheScheduledLogIsBeingPlayedColonText() As String
            Get
                Return ResourceManager.GetString("WhenTheScheduledLogIsBeingPlayedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenToTakeOnAirControlColonText() As String
            Get
                Return ResourceManager.GetString("WhenToTakeOnAirControlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichFileDoYouWantToExportTheReportToQuestion() As String
            Get
                Return ResourceManager.GetString("WhichFileDoYouWantToExportTheReportToQuestion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhichProfileNumberDoYouWantToLoad1To0QuestionText() As String
            Get
                Return ResourceManager.GetString("WhichProfileNumberDoYouWantToLoad1To0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WidthForColumnDefinition0CouldNotBeParsedText() As String
            Get
                Return ResourceManager.GetString("WidthForColumnDefinition0CouldNotBeParsedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WillAutomaticallyCopyThatHourFromParentIfAvailableText() As String
            Get
                Return ResourceManager.GetString("WillAutomaticallyCopyThatHourFromParentIfAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WithMoreThanColonText() As String
            Get
                Return ResourceManager.GetString("WithMoreThanColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WizardSettingsText() As String
            Get
                Return ResourceManager.GetString("WizardSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WordCountText() As String
            Get
                Return ResourceManager.GetString("WordCountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WorkingWithTasksInMyriadDatabaseText() As String
            Get
                Return ResourceManager.GetString("WorkingWithTasksInMyriadDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteFutureMoveForMediaItemText() As String
            Get
                Return ResourceManager.GetString("WriteFutureMoveForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteNewFutureMoveForMediaItemText() As String
            Get
                Return ResourceManager.GetString("WriteNewFutureMoveForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingAdvertLogFilesText() As String
            Get
                Return ResourceManager.GetString("WritingAdvertLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingAdvertValueInBreakToDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("WritingAdvertValueInBreakToDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingAnEntryToAdvertReconciliationFile0Text() As String
            Get
                Return ResourceManager.GetString("WritingAnEntryToAdvertReconciliationFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingAzureSettingsToLocalSettingsFileText() As String
            Get
                Return ResourceManager.GetString("WritingAzureSettingsToLocalSettingsFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingChangesToMediaItemsColonText() As String
            Get
                Return ResourceManager.GetString("WritingChangesToMediaItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingCredentialReference0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingCredentialReference0ToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDeckItemChangesToCategoryDeckText() As String
            Get
                Return ResourceManager.GetString("WritingDeckItemChangesToCategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDeckItemShiftsToCategoryDeckText() As String
            Get
                Return ResourceManager.GetString("WritingDeckItemShiftsToCategoryDeckText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogFilesText() As String
            Get
                Return ResourceManager.GetString("WritingLogFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogFileText() As String
            Get
                Return ResourceManager.GetString("WritingLogFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogFileValueText() As String
            Get
                Return ResourceManager.GetString("WritingLogFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingLogItem0ToLogText() As String
            Get
                Return ResourceManager.GetString("WritingLogItem0ToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingMediaItemToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingMediaItemToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingMetadataToExportedFileText() As String
            Get
                Return ResourceManager.GetString("WritingMetadataToExportedFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingNewLogItem0ToLogText() As String
            Get
                Return ResourceManager.GetString("WritingNewLogItem0ToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingPacketForStationValueNameText() As String
            Get
                Return ResourceManager.GetString("WritingPacketForStationValueNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingReportTo0Text() As String
            Get
                Return ResourceManager.GetString("WritingReportTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSessionFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("WritingSessionFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingStationExportSettingsFor0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("WritingStationExportSettingsFor0ToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingTestedAdvertInfoValueText() As String
            Get
                Return ResourceManager.GetString("WritingTestedAdvertInfoValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingUpdatedHourDurationsForHour0ToLogText() As String
            Get
                Return ResourceManager.GetString("WritingUpdatedHourDurationsForHour0ToLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrittenValueAdvertBreaksText() As String
            Get
                Return ResourceManager.GetString("WrittenValueAdvertBreaksText", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
