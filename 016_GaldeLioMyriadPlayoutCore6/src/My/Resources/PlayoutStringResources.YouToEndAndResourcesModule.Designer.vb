Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property YouCannotRemoveThisItemAsPlayingText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveThisItemAsPlayingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogDumpSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogDumpSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogDumpSlioNumberToSameNumberAsLogRunningSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogDumpSlioNumberToSameNumberAsLogRunningSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogDumpSlioNumberToSameNumberAsLogStoppedSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogDumpSlioNumberToSameNumberAsLogStoppedSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogGoSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogGoSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogGoSlioNumberToSameNumberAsDumpSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogGoSlioNumberToSameNumberAsDumpSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogGoSlioNumberToSameNumberAsLogRunningSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogGoSlioNumberToSameNumberAsLogRunningSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetLogGoSlioNumberToSameNumberAsLogStoppedSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetLogGoSlioNumberToSameNumberAsLogStoppedSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsAnyMediaPlayerSlioMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsDumpSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsDumpSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsLogRunningSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsLogRunningSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsLogStoppedSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsLogStoppedSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsOnAirControllerSlioNumberText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetRequestOnAirControlSlioNumberToSameNumberAsOnAirControllerSlioNumberText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnly0MultipleItemsThatAreInSameHourText() As String
            Get
                Return ResourceManager.GetString("YouCanOnly0MultipleItemsThatAreInSameHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyAddEachMediaPlayerOnceToListWheatstoneMixerChannelSlioMappingsDuplicatesColonText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyAddEachMediaPlayerOnceToListWheatstoneMixerChannelSlioMappingsDuplicatesColonT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyAddFutureMovesForSongsLinksText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyAddFutureMovesForSongsLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyCopyCategoryAndOrAttributesFromOneStationToAnotherForMultipleItemsTheyAreAllSameItemTypeText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyCopyCategoryAndOrAttributesFromOneStationToAnotherForMultipleItemsTheyAreAllSa" &
                        "meItemTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyHaveMaximum2CategoryAttributesText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyHaveMaximum2CategoryAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyHaveOneTileInFrameContainerText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyHaveOneTileInFrameContainerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyReArrangeItemsInDeckWhenDeckSortedByCurrentDeckPositionText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyReArrangeItemsInDeckWhenDeckSortedByCurrentDeckPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlyRemoveLastScreenText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlyRemoveLastScreenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanOnlySetupAutoShufflesKicksForFirst250CategoriesText() As String
            Get
                Return ResourceManager.GetString("YouCanOnlySetupAutoShufflesKicksForFirst250CategoriesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCanSetStreamUrlForUserViaUsersDetailsInUserManagementText() As String
            Get
                Return ResourceManager.GetString("YouCanSetStreamUrlForUserViaUsersDetailsInUserManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouCouldNotBeLoggedIntoRemoteDirectoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("YouCouldNotBeLoggedIntoRemoteDirectoryDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoHaveCorrectSecurityPermissionsToEditMediaPacketsText() As String
            Get
                Return ResourceManager.GetString("YouDoHaveCorrectSecurityPermissionsToEditMediaPacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectMediawallWritePermissionsToImportIntoNextAvailableMediaIdForThatType0Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectMediawallWritePermissionsToImportIntoNextAvailableMediaIdForThatType0T" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToEditScheduledLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToEditScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToEditThisHourInScheduledLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToEditThisHourInScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToMassEditLogByAddingNewHourText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToMassEditLogByAddingNewHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToMoveMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToMoveMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToMoveThisMediaItemInto0Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToMoveThisMediaItemInto0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToRemoveThisItemFromLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToRemoveThisItemFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveCorrectPermissionsToSaveToMediaIdText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveCorrectPermissionsToSaveToMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionsToEditCurrentlyHighlitHourInLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToEditCurrentlyHighlitHourInLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionsToEditMediaSchedulingText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToEditMediaSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionsToRecordNewVoiceLinksIntoScheduledLogText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionsToRecordNewVoiceLinksIntoScheduledLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHavePermissionToEditLogHour0InStation1Text() As String
            Get
                Return ResourceManager.GetString("YouDoNotHavePermissionToEditLogHour0InStation1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveRequiredPermissionsToBeAbleToSeePlayLogsForThisItemText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveRequiredPermissionsToBeAbleToSeePlayLogsForThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDoNotHaveRequiredPermissionsToBeAbleToSeeUserHistoryForThisItemText() As String
            Get
                Return ResourceManager.GetString("YouDoNotHaveRequiredPermissionsToBeAbleToSeeUserHistoryForThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouDontHaveCorrectPermissionsToMassEditLogRemotelySoYouCannotUseStationExportsText() As String
            Get
                Return ResourceManager.GetString("YouDontHaveCorrectPermissionsToMassEditLogRemotelySoYouCannotUseStationExportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanSchedule() As String
            Get
                Return ResourceManager.GetString("YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettin" &
                        "gsBeforeCanSchedule", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotFullyConfiguredThisHardwareLineAssignmentText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotFullyConfiguredThisHardwareLineAssignmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveNotYetSelectedAnyAttibutesSoThisLinkCanBeScheduledToPlayBeforeAllSongsText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotYetSelectedAnyAttibutesSoThisLinkCanBeScheduledToPlayBeforeAllSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveSelected0StationsToBeOpenedForPlaybackLicenseOnlyAllows1ToBeOpenedText() As String
            Get
                Return ResourceManager.GetString("YouHaveSelected0StationsToBeOpenedForPlaybackLicenseOnlyAllows1ToBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveSelectedSameStationYouAlreadyHaveOpenAreYouSureYouSelectedCorrectStationToApplyChangesToQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveSelectedSameStationYouAlreadyHaveOpenAreYouSureYouSelectedCorrectStationToApplyCha" &
                        "ngesToQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouHaveSpecifiedTailMediaItemThatCanOnlyBeUsedAdvertSetToBeFirstInBreakAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveSpecifiedTailMediaItemThatCanOnlyBeUsedAdvertSetToBeFirstInBreakAreYouSureYouWantT" &
                        "oContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMayNeedToRestartMyriadForAnyChangesToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("YouMayNeedToRestartMyriadForAnyChangesToTakeEffectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMightBeAddingAnEditOrRemixOfASongText() As String
            Get
                Return ResourceManager.GetString("YouMightBeAddingAnEditOrRemixOfASongText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterComputerNameOrIpAddressToConnectToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterComputerNameOrIpAddressToConnectToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterLocationAudioFileThatThisMediaItemLinkedToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterLocationAudioFileThatThisMediaItemLinkedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameForNewArtistGroupText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForNewArtistGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameForNewArtistText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForNewArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameForNewItemtitleText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForNewItemtitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameForThisPacketText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForThisPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterPortToConnectOnDefaultIs0Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterPortToConnectOnDefaultIs0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterServerNameUserNamePasswordText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterServerNameUserNamePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterStationReferenceText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterStationReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidIdFrom1To0Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidIdFrom1To0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidIdNumberForFirstMediaItemRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidIdNumberForFirstMediaItemRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidIdNumberForLastMediaItemRangeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidIdNumberForLastMediaItemRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidMediaIdFrom1To0Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidMediaIdFrom1To0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidNameForThisAutoplayerPlaylistText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidNameForThisAutoplayerPlaylistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterValidNameForThisPresetText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidNameForThisPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneCategoryAttributeToCopyToDestinationStationsText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneCategoryAttributeToCopyToDestinationStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneItemBeforeYouCanUseCheckExternalReferencesToolText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneItemBeforeYouCanUseCheckExternalReferencesToolText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneItemBeforeYouCanUseImportFromAutotrackToolText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneItemBeforeYouCanUseImportFromAutotrackToolText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneItemBeforeYouCanUseMassChangeText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneItemBeforeYouCanUseMassChangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMassDeleteFeatureText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMassDelet" &
                        "eFeatureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMediaProcessingFeatureText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneMediaItemThatYouHavePermissionToEditDeleteBeforeYouCanUseMediaProc" &
                        "essingFeatureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectAtLeastOneStationToCopySelectedCategoriesAttributesToText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneStationToCopySelectedCategoriesAttributesToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectCategoryForThisPacketText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectCategoryForThisPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectCorrectWikipediaPageToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectCorrectWikipediaPageToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectDeviceToUseListCurrentlyEmptyDoYouWantListToBeUpdatedNowQuestionText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectDeviceToUseListCurrentlyEmptyDoYouWantListToBeUpdatedNowQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectEitherAnOutputOrInputoutputHardwareLineText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectEitherAnOutputOrInputoutputHardwareLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectValidArtistFirstText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectValidArtistFirstText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSelectWhichDeviceToUseOnHardwareServerText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectWhichDeviceToUseOnHardwareServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSetMediaPlayerNumberForEachWheatstoneMixerChannelSlioMappingsText() As String
            Get
                Return ResourceManager.GetString("YouMustSetMediaPlayerNumberForEachWheatstoneMixerChannelSlioMappingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustSignInWithYourOneTimePinText() As String
            Get
                Return ResourceManager.GetString("YouMustSignInWithYourOneTimePinText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustWaitForProcessToCompleteBeforeYouCanCloseThisWindowText() As String
            Get
                Return ResourceManager.GetString("YouMustWaitForProcessToCompleteBeforeYouCanCloseThisWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustWaitUntilCurrentActionHasCompletedBeforeYouCanCloseWindowText() As String
            Get
                Return ResourceManager.GetString("YouMustWaitUntilCurrentActionHasCompletedBeforeYouCanCloseWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToRemoveAllContainersFromScreenBeforeCanBeRemovedText() As String
            Get
                Return ResourceManager.GetString("YouNeedToRemoveAllContainersFromScreenBeforeCanBeRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToRemoveAllTilesFromContainerBeforeCanBeRemovedText() As String
            Get
                Return ResourceManager.GetString("YouNeedToRemoveAllTilesFromContainerBeforeCanBeRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToSaveChangesToThisItemBeforeYouCanEditItsFutureMovesText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSaveChangesToThisItemBeforeYouCanEditItsFutureMovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouNeedToSaveItemBeforeYouCanEditItsFutureMovesText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSaveItemBeforeYouCanEditItsFutureMovesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Your0DecksHaveBeenCheckedAndUpdatedText() As String
            Get
                Return ResourceManager.GetString("Your0DecksHaveBeenCheckedAndUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourArtistGroupsAlreadyContainAllNewArtistGroupInformationText() As String
            Get
                Return ResourceManager.GetString("YourArtistGroupsAlreadyContainAllNewArtistGroupInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourAttributesHaveBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourAttributesHaveBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourCsvFileHasBeenWrittenTo012Text() As String
            Get
                Return ResourceManager.GetString("YourCsvFileHasBeenWrittenTo012Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourHourHasBeenExportedTo0112Text() As String
            Get
                Return ResourceManager.GetString("YourHourHasBeenExportedTo0112Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourHourHasBeenMixedTo0112Text() As String
            Get
                Return ResourceManager.GetString("YourHourHasBeenMixedTo0112Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourItemHasBeenExportedTo0112QuestionText() As String
            Get
                Return ResourceManager.GetString("YourItemHasBeenExportedTo0112QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourItemHasBeenExportedTo0112Text() As String
            Get
                Return ResourceManager.GetString("YourItemHasBeenExportedTo0112Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourItemHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("YourItemHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLayoutHasBeenRenamedText() As String
            Get
                Return ResourceManager.GetString("YourLayoutHasBeenRenamedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLayoutHasBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourLayoutHasBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLicenseOnlyAllowsSplitLicensesSoMyriadWillNowAutomaticallySwitchIntoMultiStationModeText() As String
            Get
                Return ResourceManager.GetString("YourLicenseOnlyAllowsSplitLicensesSoMyriadWillNowAutomaticallySwitchIntoMultiStationModeT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLicenseOnlyAllowsSplitLicensesThereAreNoSplitStationsCurrentlyInYourDatabaseText() As String
            Get
                Return ResourceManager.GetString("YourLicenseOnlyAllowsSplitLicensesThereAreNoSplitStationsCurrentlyInYourDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourListHasBeenMixedDownTo0Text() As String
            Get
                Return ResourceManager.GetString("YourListHasBeenMixedDownTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourListHasBeenSavedTo0Text() As String
            Get
                Return ResourceManager.GetString("YourListHasBeenSavedTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourListHasBeenSentToLogForText() As String
            Get
                Return ResourceManager.GetString("YourListHasBeenSentToLogForText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourLogHasBeenExportedText() As String
            Get
                Return ResourceManager.GetString("YourLogHasBeenExportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourMappingsHaveBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourMappingsHaveBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourMediaItemsHaveBeenExportedTo0Text() As String
            Get
                Return ResourceManager.GetString("YourMediaItemsHaveBeenExportedTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourMediawallEmptyWouldYouLikeToDownloadDemoPackToGetYouStartedQuestionText() As String
            Get
                Return ResourceManager.GetString("YourMediawallEmptyWouldYouLikeToDownloadDemoPackToGetYouStartedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourMixdownHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("YourMixdownHasBeenExportedTo011DoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourNewLocalStationHasBeenCreatedText() As String
            Get
                Return ResourceManager.GetString("YourNewLocalStationHasBeenCreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourPacketHasBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourPacketHasBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourPlaylistHasBeenSentToAutoplayerAs0Text() As String
            Get
                Return ResourceManager.GetString("YourPlaylistHasBeenSentToAutoplayerAs0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourSettingsHaveBeenSavedAs0Text() As String
            Get
                Return ResourceManager.GetString("YourSettingsHaveBeenSavedAs0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourStationInformationHasBeenUpdatedText() As String
            Get
                Return ResourceManager.GetString("YourStationInformationHasBeenUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourTransportItemsHaveBeenExportedTo0Text() As String
            Get
                Return ResourceManager.GetString("YourTransportItemsHaveBeenExportedTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourUserAccountDoesNotHavePermissionToSynchroniseDataFromRemoteDatabaseDoesNotHaveReadPermissionText() As String
            Get
                Return ResourceManager.GetString("YourUserAccountDoesNotHavePermissionToSynchroniseDataFromRemoteDatabaseDoesNotHaveReadPer" &
                        "missionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouWillNeedToEnterTheDetailsOfYourSQLServerAndFileLocationsText() As String
            Get
                Return ResourceManager.GetString("YouWillNeedToEnterTheDetailsOfYourSQLServerAndFileLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouWillNeedToReOpenStationForAllChangesToEncoderConnectionsToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("YouWillNeedToReOpenStationForAllChangesToEncoderConnectionsToTakeEffectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouWillNeedToReOpenStationForAllChangesToMyriadOcpConnectionsToTakeEffectText() As String
            Get
                Return ResourceManager.GetString("YouWillNeedToReOpenStationForAllChangesToMyriadOcpConnectionsToTakeEffectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ZoomToLoopSectionText() As String
            Get
                Return ResourceManager.GetString("ZoomToLoopSectionText", resourceCulture)
            End Get
        End Property
    End Class

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadPlayoutCore6.Resources", GetType(Resources).Assembly)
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
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace
