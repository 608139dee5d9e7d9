Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property TotallengthFieldCannotBeSetToLessThanZeroText() As String
            Get
                Return ResourceManager.GetString("TotallengthFieldCannotBeSetToLessThanZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalLengthStringFormatText() As String
            Get
                Return ResourceManager.GetString("TotalLengthStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalNumberPlaysSinceAddingToThisCategoryTooltip() As String
            Get
                Return ResourceManager.GetString("TotalNumberPlaysSinceAddingToThisCategoryTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalTimeRemainingColonText() As String
            Get
                Return ResourceManager.GetString("TotalTimeRemainingColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TotalTimeToNextStopColonText() As String
            Get
                Return ResourceManager.GetString("TotalTimeToNextStopColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransferLogColonText() As String
            Get
                Return ResourceManager.GetString("TransferLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransferLogPlaybackText() As String
            Get
                Return ResourceManager.GetString("TransferLogPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransferLogPlaybackToOtherComputerText() As String
            Get
                Return ResourceManager.GetString("TransferLogPlaybackToOtherComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransferLogPlaybackToThisComputerFromCurrentOnAirComputerText() As String
            Get
                Return ResourceManager.GetString("TransferLogPlaybackToThisComputerFromCurrentOnAirComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransfersLogPlaybackToAnotherComputerRunningMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("TransfersLogPlaybackToAnotherComputerRunningMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransportFilesText() As String
            Get
                Return ResourceManager.GetString("TransportFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TriggerItemsText() As String
            Get
                Return ResourceManager.GetString("TriggerItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrimmingToSelectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("TrimmingToSelectionEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrimReasonColonText() As String
            Get
                Return ResourceManager.GetString("TrimReasonColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrimToTheSelectionTooltip() As String
            Get
                Return ResourceManager.GetString("TrimToTheSelectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TroubleshootingMenuText() As String
            Get
                Return ResourceManager.GetString("TroubleshootingMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TryingToConnectToCalrecConsole0Text() As String
            Get
                Return ResourceManager.GetString("TryingToConnectToCalrecConsole0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TryingToConnectToDhdConsole0Text() As String
            Get
                Return ResourceManager.GetString("TryingToConnectToDhdConsole0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TryingToConnectToDRAuronMixer0Text() As String
            Get
                Return ResourceManager.GetString("TryingToConnectToDRAuronMixer0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TryToLoginToMyriadUsingWindowsUsernameText() As String
            Get
                Return ResourceManager.GetString("TryToLoginToMyriadUsingWindowsUsernameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TurningThisOffWillIncludeAnyItemsThatWereDeletedDroppedText() As String
            Get
                Return ResourceManager.GetString("TurningThisOffWillIncludeAnyItemsThatWereDeletedDroppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TurnsOnFirstLineOnFirstDeviceInHardwareManagerCommandCommentText() As String
            Get
                Return ResourceManager.GetString("TurnsOnFirstLineOnFirstDeviceInHardwareManagerCommandCommentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TypesColonText() As String
            Get
                Return ResourceManager.GetString("TypesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UdpPortColonText() As String
            Get
                Return ResourceManager.GetString("UdpPortColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnderColonText() As String
            Get
                Return ResourceManager.GetString("UnderColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnderrunningText() As String
            Get
                Return ResourceManager.GetString("UnderrunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnderstandingResponseToValidateAccessTokenErrorText() As String
            Get
                Return ResourceManager.GetString("UnderstandingResponseToValidateAccessTokenErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnderstandingTheResponseToTheRequestToJoinTheRoomErrorText() As String
            Get
                Return ResourceManager.GetString("UnderstandingTheResponseToTheRequestToJoinTheRoomErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UndoAutoProcessEllipsisText() As String
            Get
                Return ResourceManager.GetString("UndoAutoProcessEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UndoProcessingText() As String
            Get
                Return ResourceManager.GetString("UndoProcessingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UndoTooltip() As String
            Get
                Return ResourceManager.GetString("UndoTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnknownSetTypeErrorText() As String
            Get
                Return ResourceManager.GetString("UnknownSetTypeErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnlockingText() As String
            Get
                Return ResourceManager.GetString("UnlockingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnMutesAllPreviouslyMutedPlayersText() As String
            Get
                Return ResourceManager.GetString("UnMutesAllPreviouslyMutedPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnScheduleLogValueToValueSuccessText() As String
            Get
                Return ResourceManager.GetString("UnScheduleLogValueToValueSuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnScheduleValueHoursText() As String
            Get
                Return ResourceManager.GetString("UnScheduleValueHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedConnectionTypeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedConnectionTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedExporttypeWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("UnsupportedExporttypeWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnsupportedOutputTypeText() As String
            Get
                Return ResourceManager.GetString("UnsupportedOutputTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatedAdvertlogsDropboxCredentialsForStation0Text() As String
            Get
                Return ResourceManager.GetString("UpdatedAdvertlogsDropboxCredentialsForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatedMainlogsDropboxCredentialsForStation0Text() As String
            Get
                Return ResourceManager.GetString("UpdatedMainlogsDropboxCredentialsForStation0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatedOCPBlueskyCredentialsForStationValueText() As String
            Get
                Return ResourceManager.GetString("UpdatedOCPBlueskyCredentialsForStationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatesListAvailablePacketsText() As String
            Get
                Return ResourceManager.GetString("UpdatesListAvailablePacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatesLogDisplayWithLatestInformationFromMyriadDatabaseThisDoesNotRecalculateAnyAutofadeRunToTimeCalculationsText() As String
            Get
                Return ResourceManager.GetString("UpdatesLogDisplayWithLatestInformationFromMyriadDatabaseThisDoesNotRecalculateAnyAutofad" & _
                        "eRunToTimeCalculationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatesStartTimesForAllItemsInThisHourInAutofadeModeRecalculatesTimingAdjustmentsToRunToTimeText() As String
            Get
                Return ResourceManager.GetString("UpdatesStartTimesForAllItemsInThisHourInAutofadeModeRecalculatesTimingAdjustmentsToRunTo" & _
                        "TimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingDisplayEllipsisText() As String
            Get
                Return ResourceManager.GetString("UpdatingDisplayEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingDisplayText() As String
            Get
                Return ResourceManager.GetString("UpdatingDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingEllipsisText() As String
            Get
                Return ResourceManager.GetString("UpdatingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingLogItemWithListenerRequestText() As String
            Get
                Return ResourceManager.GetString("UpdatingLogItemWithListenerRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingMediaItemText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingPlayTargetForItemInMediaPacket1Text() As String
            Get
                Return ResourceManager.GetString("UpdatingPlayTargetForItemInMediaPacket1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingTimingInfoFor0InLogText() As String
            Get
                Return ResourceManager.GetString("UpdatingTimingInfoFor0InLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadArtistGroupsText() As String
            Get
                Return ResourceManager.GetString("UploadArtistGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadedMediaItem0ToRemoteMediawallText() As String
            Get
                Return ResourceManager.GetString("UploadedMediaItem0ToRemoteMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingArtistGroupInformationToMyriadWebServiceText() As String
            Get
                Return ResourceManager.GetString("UploadingArtistGroupInformationToMyriadWebServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("UploadingDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingMediaFilesEllipsisText() As String
            Get
                Return ResourceManager.GetString("UploadingMediaFilesEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingSecurityDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("UploadingSecurityDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingStationInformationText() As String
            Get
                Return ResourceManager.GetString("UploadingStationInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadingStationSettingsForStationText() As String
            Get
                Return ResourceManager.GetString("UploadingStationSettingsForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadsHighlitHourToRemoteStationUsingMyriadReplicationText() As String
            Get
                Return ResourceManager.GetString("UploadsHighlitHourToRemoteStationUsingMyriadReplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadThisItemToRemoteStationMenuText() As String
            Get
                Return ResourceManager.GetString("UploadThisItemToRemoteStationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UploadValueToRemoteDatabasePromptText() As String
            Get
                Return ResourceManager.GetString("UploadValueToRemoteDatabasePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseAutoCompleteInTitleArtistText() As String
            Get
                Return ResourceManager.GetString("UseAutoCompleteInTitleArtistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseCategoryColoursText() As String
            Get
                Return ResourceManager.GetString("UseCategoryColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseChannelOnToStartStopPlaybackText() As String
            Get
                Return ResourceManager.GetString("UseChannelOnToStartStopPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseCustomColoursColonText() As String
            Get
                Return ResourceManager.GetString("UseCustomColoursColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseCustomColoursText() As String
            Get
                Return ResourceManager.GetString("UseCustomColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsedByOtherMediaText() As String
            Get
                Return ResourceManager.GetString("UsedByOtherMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseDefaultColoursText() As String
            Get
                Return ResourceManager.GetString("UseDefaultColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsedInHoursText() As String
            Get
                Return ResourceManager.GetString("UsedInHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsedYouHaveMultipleSmartinfoDisplaysText() As String
            Get
                Return ResourceManager.GetString("UsedYouHaveMultipleSmartinfoDisplaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseFaderStartChannelOnViaSlioToStartStopPlaybackText() As String
            Get
                Return ResourceManager.GetString("UseFaderStartChannelOnViaSlioToStartStopPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseFaderStartEitherChannelOnOrFaderBeingMovedToStartStopPlaybackText() As String
            Get
                Return ResourceManager.GetString("UseFaderStartEitherChannelOnOrFaderBeingMovedToStartStopPlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseItemsCategoryColourText() As String
            Get
                Return ResourceManager.GetString("UseItemsCategoryColourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseItemsCustomColoursText() As String
            Get
                Return ResourceManager.GetString("UseItemsCustomColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseItemTypeColoursText() As String
            Get
                Return ResourceManager.GetString("UseItemTypeColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLargeFontDisplayWhereAvailableExperimentalParenthesesText() As String
            Get
                Return ResourceManager.GetString("UseLargeFontDisplayWhereAvailableExperimentalParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLegacyKeyboardShortcutsForMediaPlayersText() As String
            Get
                Return ResourceManager.GetString("UseLegacyKeyboardShortcutsForMediaPlayersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLevelTriggerToStartRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("UseLevelTriggerToStartRecordingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLevelTriggerWhenRecordingUsingRecordersText() As String
            Get
                Return ResourceManager.GetString("UseLevelTriggerWhenRecordingUsingRecordersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseModernV6ScriptEngineText() As String
            Get
                Return ResourceManager.GetString("UseModernV6ScriptEngineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserAccountUsedToConnectToRemoteSystemDoesNotHavePermissionToSynchroniseDataFromRemoteDatabaseDoesNotHaveReadPermissionText() As String
            Get
                Return ResourceManager.GetString("UserAccountUsedToConnectToRemoteSystemDoesNotHavePermissionToSynchroniseDataFromRemoteDa" & _
                        "tabaseDoesNotHaveReadPermissionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserCannotAccessMyriadNewsTooManyExistingUsersText() As String
            Get
                Return ResourceManager.GetString("UserCannotAccessMyriadNewsTooManyExistingUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("UserDatabaseValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserDoesNotHaveCorrectDatabasePermissionsToUpdateTheLocationInfoText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHaveCorrectDatabasePermissionsToUpdateTheLocationInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserDoesNotHavePermissionsToEditTheScheduledHourText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionsToEditTheScheduledHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserDoesNotHavePermissionToUpdateMediaItemText() As String
            Get
                Return ResourceManager.GetString("UserDoesNotHavePermissionToUpdateMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserFailedToSendStoryToLocationText() As String
            Get
                Return ResourceManager.GetString("UserFailedToSendStoryToLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernamePasswordMustBeForValidUserOnRemoteSystemThatHasPermissionsToAllowDataToBeReplicatedColonText() As String
            Get
                Return ResourceManager.GetString("UsernamePasswordMustBeForValidUserOnRemoteSystemThatHasPermissionsToAllowDataToBeReplicat" & _
                        "edColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNoEditMyriadDatabaseSettingsPermissionSoCannotUpdateTheLocationInfoErrorText() As String
            Get
                Return ResourceManager.GetString("UserNoEditMyriadDatabaseSettingsPermissionSoCannotUpdateTheLocationInfoErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNoPermissionsToEditTheScheduledHourValueText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionsToEditTheScheduledHourValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNoPermissionsToRemotelyConnectToMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionsToRemotelyConnectToMyriadPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNoPermissionToRemoveHourFromLogValueText() As String
            Get
                Return ResourceManager.GetString("UserNoPermissionToRemoveHourFromLogValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNotLoggedInText() As String
            Get
                Return ResourceManager.GetString("UserNotLoggedInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserValueSentStoryToLocationText() As String
            Get
                Return ResourceManager.GetString("UserValueSentStoryToLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserValueUsingMyriadNewsInOtherLocationsText() As String
            Get
                Return ResourceManager.GetString("UserValueUsingMyriadNewsInOtherLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSmoothEditWithinMyriadPlayoutToSeeAvailableCommandsText() As String
            Get
                Return ResourceManager.GetString("UseSmoothEditWithinMyriadPlayoutToSeeAvailableCommandsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSpecificStreamUrlColonText() As String
            Get
                Return ResourceManager.GetString("UseSpecificStreamUrlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseThisMyriadUsersStreamUrlColonText() As String
            Get
                Return ResourceManager.GetString("UseThisMyriadUsersStreamUrlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValidatingGaldeLioAccountCredentialsText() As String
            Get
                Return ResourceManager.GetString("ValidatingGaldeLioAccountCredentialsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValidValuesForDumpTypeAreText() As String
            Get
                Return ResourceManager.GetString("ValidValuesForDumpTypeAreText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value012Text() As String
            Get
                Return ResourceManager.GetString("Value012Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value01FailedToDeleteFavouritesSet2Text() As String
            Get
                Return ResourceManager.GetString("Value01FailedToDeleteFavouritesSet2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value01Text() As String
            Get
                Return ResourceManager.GetString("Value01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value01WithBracketsText() As String
            Get
                Return ResourceManager.GetString("Value01WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0To12FailedToRenameFavouritesSet3Text() As String
            Get
                Return ResourceManager.GetString("Value0To12FailedToRenameFavouritesSet3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value0To12Text() As String
            Get
                Return ResourceManager.GetString("Value0To12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value12AlreadyBeingAddedText() As String
            Get
                Return ResourceManager.GetString("Value12AlreadyBeingAddedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value12Text() As String
            Get
                Return ResourceManager.GetString("Value12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value1ActionsCancelledText() As String
            Get
                Return ResourceManager.GetString("Value1ActionsCancelledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Value1Colon2WithBracketsText() As String
            Get
                Return ResourceManager.GetString("Value1Colon2WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueActionsFailedText() As String
            Get
                Return ResourceManager.GetString("ValueActionsFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueActionsSucceeded1Text() As String
            Get
                Return ResourceManager.GetString("ValueActionsSucceeded1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInArtistGroup1Text() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInArtistGroup1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueAlreadyInThisPacketSoCannotBeAddedAgainText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInThisPacketSoCannotBeAddedAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueBreakDateUtc1Reference2Text() As String
            Get
                Return ResourceManager.GetString("ValueBreakDateUtc1Reference2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCannotConnectToRemoteMyriadPlayoutSplitStationOn1BecauseMyriadAlreadyConnectingTo2Text() As String
            Get
                Return ResourceManager.GetString("ValueCannotConnectToRemoteMyriadPlayoutSplitStationOn1BecauseMyriadAlreadyConnectingTo2T" & _
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCannotStartWithoutMyriadDatabaseConfigureUsingMyriadPlayoutBeforeCanStartText() As String
            Get
                Return ResourceManager.GetString("ValueCannotStartWithoutMyriadDatabaseConfigureUsingMyriadPlayoutBeforeCanStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueColon1Text() As String
            Get
                Return ResourceManager.GetString("ValueColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueConnectingIssueColon1Text() As String
            Get
                Return ResourceManager.GetString("ValueConnectingIssueColon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueConnectingText() As String
            Get
                Return ResourceManager.GetString("ValueConnectingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueCopyText() As String
            Get
                Return ResourceManager.GetString("ValueCopyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueDuplicate12DuplicateInstancesText() As String
            Get
                Return ResourceManager.GetString("ValueDuplicate12DuplicateInstancesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueEndText() As String
            Get
                Return ResourceManager.GetString("ValueEndText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueFailedColonText() As String
            Get
                Return ResourceManager.GetString("ValueFailedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueForStation1Text() As String
            Get
                Return ResourceManager.GetString("ValueForStation1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueFurtherItemsToImportEllipsisText() As String
            Get
                Return ResourceManager.GetString("ValueFurtherItemsToImportEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueGroupId1Text() As String
            Get
                Return ResourceManager.GetString("ValueGroupId1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueGroupsText() As String
            Get
                Return ResourceManager.GetString("ValueGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHasSuccessfullyImportedDeleteOriginalFilePromptText() As String
            Get
                Return ResourceManager.GetString("ValueHasSuccessfullyImportedDeleteOriginalFilePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueHertzVibratoEllipsisText() As String
            Get
                Return ResourceManager.GetString("ValueHertzVibratoEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueImportedText() As String
            Get
                Return ResourceManager.GetString("ValueImportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsCommaStringFormatText() As String
            Get
                Return ResourceManager.GetString("ValueItemsCommaStringFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsHadTheirAttributesCopiedToOtherStationsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsHadTheirAttributesCopiedToOtherStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsHadTheirAttributesCopiedToOtherStationsWithWarningsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsHadTheirAttributesCopiedToOtherStationsWithWarningsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsHaveBeenUpdatedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsHaveBeenUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWereUpdatedThereWereSomeWarningsReportedWouldYouLikeToSeeListWarningsQuestionText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWereUpdatedThereWereSomeWarningsReportedWouldYouLikeToSeeListWarningsQuestionT" & _
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWereUpdatedWithValueWarningsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWereUpdatedWithValueWarningsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsWillHaveArtistNameLineSplitIntoSeparateArtistsThisProcessCannotBeUndoneText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillHaveArtistNameLineSplitIntoSeparateArtistsThisProcessCannotBeUndoneText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueItemsYouHaveSelectedAreNotAudioMediaItemsText() As String
            Get
                Return ResourceManager.GetString("ValueItemsYouHaveSelectedAreNotAudioMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueLayoutText() As String
            Get
                Return ResourceManager.GetString("ValueLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueLogItemsText() As String
            Get
                Return ResourceManager.GetString("ValueLogItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaEditorText() As String
            Get
                Return ResourceManager.GetString("ValueMediaEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaItem1OnMediawallText() As String
            Get
                Return ResourceManager.GetString("ValueMediaItem1OnMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaItemsWereExportedTo122DoYouWantToOpenThisFolderInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("ValueMediaItemsWereExportedTo122DoYouWantToOpenThisFolderInExplorerQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaItemsWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("ValueMediaItemsWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaPlayer1Text() As String
            Get
                Return ResourceManager.GetString("ValueMediaPlayer1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaPreviewText() As String
            Get
                Return ResourceManager.GetString("ValueMediaPreviewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMediaViewText() As String
            Get
                Return ResourceManager.GetString("ValueMediaViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMidText() As String
            Get
                Return ResourceManager.GetString("ValueMidText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMyriadAnywhereConnectionsText() As String
            Get
                Return ResourceManager.GetString("ValueMyriadAnywhereConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMyriadNetworkControlText() As String
            Get
                Return ResourceManager.GetString("ValueMyriadNetworkControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueMyriadNetworkStatusText() As String
            Get
                Return ResourceManager.GetString("ValueMyriadNetworkStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNewArtistGroupsCreated1ArtistGroupsUpdatedRestoredText() As String
            Get
                Return ResourceManager.GetString("ValueNewArtistGroupsCreated1ArtistGroupsUpdatedRestoredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueNoLogitemText() As String
            Get
                Return ResourceManager.GetString("ValueNoLogitemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOcpStatusText() As String
            Get
                Return ResourceManager.GetString("ValueOcpStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOnAirControlText() As String
            Get
                Return ResourceManager.GetString("ValueOnAirControlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOnAirStatusText() As String
            Get
                Return ResourceManager.GetString("ValueOnAirStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueOnMediaWallText() As String
            Get
                Return ResourceManager.GetString("ValueOnMediaWallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValuePacketsText() As String
            Get
                Return ResourceManager.GetString("ValuePacketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValuePeriodValueText() As String
            Get
                Return ResourceManager.GetString("ValuePeriodValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValuePrintLogText() As String
            Get
                Return ResourceManager.GetString("ValuePrintLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueProfileValueParenthesesText() As String
            Get
                Return ResourceManager.GetString("ValueProfileValueParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueScanParenthesesText() As String
            Get
                Return ResourceManager.GetString("ValueScanParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSoCannotBeExportedDoYouWantToExportOnlyAudioItemsAnywayQuestionText() As String
            Get
                Return ResourceManager.GetString("ValueSoCannotBeExportedDoYouWantToExportOnlyAudioItemsAnywayQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSplitsColonText() As String
            Get
                Return ResourceManager.GetString("ValueSplitsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSplitsIssueText() As String
            Get
                Return ResourceManager.GetString("ValueSplitsIssueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueSplitsText() As String
            Get
                Return ResourceManager.GetString("ValueSplitsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueStartText() As String
            Get
                Return ResourceManager.GetString("ValueStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueTheMediaRecorderText() As String
            Get
                Return ResourceManager.GetString("ValueTheMediaRecorderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueTheSegueEditorText() As String
            Get
                Return ResourceManager.GetString("ValueTheSegueEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueToMasterText() As String
            Get
                Return ResourceManager.GetString("ValueToMasterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueTransportFilesWereCreatedIn1223Text() As String
            Get
                Return ResourceManager.GetString("ValueTransportFilesWereCreatedIn1223Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ValueUnusedArtistsHaveBeenDeletedText() As String
            Get
                Return ResourceManager.GetString("ValueUnusedArtistsHaveBeenDeletedText", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
