Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText() As String
            Get
                Return ResourceManager.GetString("DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataFileLocationValueDoesNotExistCreateItPromptText() As String
            Get
                Return ResourceManager.GetString("DataFileLocationValueDoesNotExistCreateItPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataLocationsColonText() As String
            Get
                Return ResourceManager.GetString("DataLocationsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataLocationsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("DataLocationsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataLocationsText() As String
            Get
                Return ResourceManager.GetString("DataLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataLocationValueText() As String
            Get
                Return ResourceManager.GetString("DataLocationValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateRestrictedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("DateRestrictedWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateTimeCouldNotBeDeterminedFromLogfileValueText() As String
            Get
                Return ResourceManager.GetString("DateTimeCouldNotBeDeterminedFromLogfileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DayWhenRunText() As String
            Get
                Return ResourceManager.GetString("DayWhenRunText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DebugFullDescText() As String
            Get
                Return ResourceManager.GetString("DebugFullDescText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DebugNormalDescText() As String
            Get
                Return ResourceManager.GetString("DebugNormalDescText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DebugOffDescText() As String
            Get
                Return ResourceManager.GetString("DebugOffDescText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("DefaultAssignmentSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultClockAssignmentSetCouldNotBeFoundSoSchedulingCouldNotContinueText() As String
            Get
                Return ResourceManager.GetString("DefaultClockAssignmentSetCouldNotBeFoundSoSchedulingCouldNotContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("DefaultClockAssignmentSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultMyriadLayoutsWillNowBeReInstalledText() As String
            Get
                Return ResourceManager.GetString("DefaultMyriadLayoutsWillNowBeReInstalledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultPortForMyriadAnywhereCloudPort443Text() As String
            Get
                Return ResourceManager.GetString("DefaultPortForMyriadAnywhereCloudPort443Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultPortForMyriadRemoteEditServerPort6947Text() As String
            Get
                Return ResourceManager.GetString("DefaultPortForMyriadRemoteEditServerPort6947Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultText() As String
            Get
                Return ResourceManager.GetString("DefaultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultUserAccountsUsernameCouldNotBeReadText() As String
            Get
                Return ResourceManager.GetString("DefaultUserAccountsUsernameCouldNotBeReadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteAllMediaItemsSpecifiedInListFileText() As String
            Get
                Return ResourceManager.GetString("DeleteAllMediaItemsSpecifiedInListFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteClockText() As String
            Get
                Return ResourceManager.GetString("DeleteClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteCurrentlySelectedClockTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteCurrentlySelectedClockTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteCurrentlySelectedItemText() As String
            Get
                Return ResourceManager.GetString("DeleteCurrentlySelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Deleted0Text() As String
            Get
                Return ResourceManager.GetString("Deleted0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedExistingAdvertLogFileValueText() As String
            Get
                Return ResourceManager.GetString("DeletedExistingAdvertLogFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedText() As String
            Get
                Return ResourceManager.GetString("DeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteFutureMoveForMediaItemText() As String
            Get
                Return ResourceManager.GetString("DeleteFutureMoveForMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteItemText() As String
            Get
                Return ResourceManager.GetString("DeleteItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteLogItemText() As String
            Get
                Return ResourceManager.GetString("DeleteLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteMediaMyriadTaskCouldNotLockFile0Colon1Text() As String
            Get
                Return ResourceManager.GetString("DeleteMediaMyriadTaskCouldNotLockFile0Colon1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletesCurrentLayoutText() As String
            Get
                Return ResourceManager.GetString("DeletesCurrentLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSelectedClockText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSingleMediaItemText() As String
            Get
                Return ResourceManager.GetString("DeleteSingleMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSourceFilesText() As String
            Get
                Return ResourceManager.GetString("DeleteSourceFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteTheSelectedMediaItemText() As String
            Get
                Return ResourceManager.GetString("DeleteTheSelectedMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisClockMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteThisClockMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisLogoText() As String
            Get
                Return ResourceManager.GetString("DeleteThisLogoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisMediaItemText() As String
            Get
                Return ResourceManager.GetString("DeleteThisMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisPresetText() As String
            Get
                Return ResourceManager.GetString("DeleteThisPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisVoiceTrackRecordingText() As String
            Get
                Return ResourceManager.GetString("DeleteThisVoiceTrackRecordingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingClock0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingClock0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingClockAssignmentSetsItems0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingClockAssignmentSetsItems0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingConnection01FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingConnection01FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingCredentialReference0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingCredentialReference0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingExistingMediaPack0Text() As String
            Get
                Return ResourceManager.GetString("DeletingExistingMediaPack0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingFile0ForMediaItem1Text() As String
            Get
                Return ResourceManager.GetString("DeletingFile0ForMediaItem1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingFolder0FromMediaRecycleFolderText() As String
            Get
                Return ResourceManager.GetString("DeletingFolder0FromMediaRecycleFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingHour0FromLogInDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingHour0FromLogInDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingHour0FromLogInSqlDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingHour0FromLogInSqlDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingImage0Text() As String
            Get
                Return ResourceManager.GetString("DeletingImage0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingItemFromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingItemFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingItemsNotesFromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingItemsNotesFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingItemsRejectedItemHistoryFromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingItemsRejectedItemHistoryFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLiveReadScript0Text() As String
            Get
                Return ResourceManager.GetString("DeletingLiveReadScript0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogAdvertbreaksItemsForDateRange0To1FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogAdvertbreaksItemsForDateRange0To1FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogHoursForDateRange0To1FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogHoursForDateRange0To1FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogNotesForDateRange0To1FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogNotesForDateRange0To1FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogNotesForHour0FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogNotesForHour0FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogRejecteditemsForDateRange0To1FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogRejecteditemsForDateRange0To1FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLogRejecteditemsForHour0FromLogText() As String
            Get
                Return ResourceManager.GetString("DeletingLogRejecteditemsForHour0FromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingMediaIdValueText() As String
            Get
                Return ResourceManager.GetString("DeletingMediaIdValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("DeletingMediaItem0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingMediaItem0ThisUsuallyCausedByBeingInUseSomewhereText() As String
            Get
                Return ResourceManager.GetString("DeletingMediaItem0ThisUsuallyCausedByBeingInUseSomewhereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingMediaItemFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingMediaItemFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingMediaItemValueText() As String
            Get
                Return ResourceManager.GetString("DeletingMediaItemValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingOldOrphanedFile0TheRestFilesWillStillBeMovedIntoPlaceText() As String
            Get
                Return ResourceManager.GetString("DeletingOldOrphanedFile0TheRestFilesWillStillBeMovedIntoPlaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingOriginalFile0Text() As String
            Get
                Return ResourceManager.GetString("DeletingOriginalFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingPacketValueText() As String
            Get
                Return ResourceManager.GetString("DeletingPacketValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingSourceFileValueText() As String
            Get
                Return ResourceManager.GetString("DeletingSourceFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationAttribute0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingStationAttribute0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingStationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationExport0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingStationExport0FromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationInfoFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingStationInfoFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationLogoFromValueText() As String
            Get
                Return ResourceManager.GetString("DeletingStationLogoFromValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingStationText() As String
            Get
                Return ResourceManager.GetString("DeletingStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletionTypeColonText() As String
            Get
                Return ResourceManager.GetString("DeletionTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Destination0IsAlreadySetToBeAssignedFromSource1Text() As String
            Get
                Return ResourceManager.GetString("Destination0IsAlreadySetToBeAssignedFromSource1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationLogColonText() As String
            Get
                Return ResourceManager.GetString("DestinationLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationMediaFieldForSource0IsNotSetText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaFieldForSource0IsNotSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationMediaIdColonText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaIdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationMediaIdText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationMediaText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationMediaTypeText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationpathRequiredText() As String
            Get
                Return ResourceManager.GetString("DestinationpathRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationStartHourColonText() As String
            Get
                Return ResourceManager.GetString("DestinationStartHourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationStationColonText() As String
            Get
                Return ResourceManager.GetString("DestinationStationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationTypeColonText() As String
            Get
                Return ResourceManager.GetString("DestinationTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestMediaIdText() As String
            Get
                Return ResourceManager.GetString("DestMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DetailedStatisticsText() As String
            Get
                Return ResourceManager.GetString("DetailedStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DetectingExtroText() As String
            Get
                Return ResourceManager.GetString("DetectingExtroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeterminingWhichMediaItemToUpdateColonText() As String
            Get
                Return ResourceManager.GetString("DeterminingWhichMediaItemToUpdateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceValueLineValueText() As String
            Get
                Return ResourceManager.GetString("DeviceValueLineValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DiagnosticLoggingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DiagnosticLoggingOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DidImportText() As String
            Get
                Return ResourceManager.GetString("DidImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseCouldNotBeCheckedToValidateDirectoryApplicationSecurityInformationColonText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseCouldNotBeCheckedToValidateDirectoryApplicationSecurityInformationColonT" &
                        "ext", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseCouldNotBeOpenedErrorText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseCouldNotBeOpenedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseCouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseCouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseLocationNotSetPleaseUseMyriadPlayoutToCheckDirectoryLocationSettingsText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseLocationNotSetPleaseUseMyriadPlayoutToCheckDirectoryLocationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseProfileCouldNotBeReadErrorText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseProfileCouldNotBeReadErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseSettingsInformationCouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseSettingsInformationCouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("DirectoryPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayDetailedMediaStatisticsText() As String
            Get
                Return ResourceManager.GetString("DisplayDetailedMediaStatisticsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingMediaFutureMovesReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingMediaFutureMovesReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToExportClockAssignmentsToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToExportClockAssignmentsToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToExportFileToErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToExportFileToErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingScheduleHourInformationReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingScheduleHourInformationReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingScheduleWarningsReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingScheduleWarningsReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingStationEnablerLicensingWindowErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingStationEnablerLicensingWindowErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheSaveAsDialogWindowToDetermineTheLocationToExportTheClockToText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheSaveAsDialogWindowToDetermineTheLocationToExportTheClockToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheScheduledMediaItemReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheScheduledMediaItemReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheUserSummaryReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheUserSummaryReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayListTypicalPortNumbersTooltip() As String
            Get
                Return ResourceManager.GetString("DisplayListTypicalPortNumbersTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayLiveReadScriptFileText() As String
            Get
                Return ResourceManager.GetString("DisplayLiveReadScriptFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayMediaBrowserMenuText() As String
            Get
                Return ResourceManager.GetString("DisplayMediaBrowserMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplaySettingsTooltip() As String
            Get
                Return ResourceManager.GetString("DisplaySettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoesNotHaveWritePermissionsToTheMediaItem() As String
            Get
                Return ResourceManager.GetString("DoesNotHaveWritePermissionsToTheMediaItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoNotAllowSchedulingText() As String
            Get
                Return ResourceManager.GetString("DoNotAllowSchedulingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoNotHaveCorrectMediaWallWritePermissionsToAddANewMediaItemIntoAdvertRangeText() As String
            Get
                Return ResourceManager.GetString("DoNotHaveCorrectMediaWallWritePermissionsToAddANewMediaItemIntoAdvertRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText() As String
            Get
                Return ResourceManager.GetString("DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoNotPlayAsSweeperText() As String
            Get
                Return ResourceManager.GetString("DoNotPlayAsSweeperText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadFailedFromText() As String
            Get
                Return ResourceManager.GetString("DownloadFailedFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingLogFileValueText() As String
            Get
                Return ResourceManager.GetString("DownloadingLogFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingMediaPackText() As String
            Get
                Return ResourceManager.GetString("DownloadingMediaPackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadOnlyText() As String
            Get
                Return ResourceManager.GetString("DownloadOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouStillWantLinkDeletedQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouStillWantLinkDeletedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouStillWantVoiceTrackDeletedQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouStillWantVoiceTrackDeletedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantTheCurrentWeekCopiedToTheNewWeekQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantTheCurrentWeekCopiedToTheNewWeekQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToBeTakenToYourOnlineBRAccountToLocateYourMyriadAnywhereApiKeyPromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToBeTakenToYourOnlineBRAccountToLocateYourMyriadAnywhereApiKeyPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToDeleteVoiceLinkRecordingIn0FromMediawallQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToDeleteVoiceLinkRecordingIn0FromMediawallQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToDeleteVoiceTrackRecordingIn0FromMediawallQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToDeleteVoiceTrackRecordingIn0FromMediawallQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToImport0QuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToImport0QuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToOnlySeePendingFutureMovesIEThoseThatHaveNotYetHappenedQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToOnlySeePendingFutureMovesIEThoseThatHaveNotYetHappenedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToRunMyriadUsingDarkThemeQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToRunMyriadUsingDarkThemeQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToRunMyriadValueInDarkModePromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToRunMyriadValueInDarkModePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSaveChangesYouHaveMadeToTheseClockAssignmentsQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveChangesYouHaveMadeToTheseClockAssignmentsQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToStopImportQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToStopImportQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DropFadeLockAbbrText() As String
            Get
                Return ResourceManager.GetString("DropFadeLockAbbrText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DroppedAutotrimText() As String
            Get
                Return ResourceManager.GetString("DroppedAutotrimText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuckedText() As String
            Get
                Return ResourceManager.GetString("DuckedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationColon0Text() As String
            Get
                Return ResourceManager.GetString("DurationColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("DurationVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EachLineInFileAnExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("EachLineInFileAnExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EachLineInFileMediaIdText() As String
            Get
                Return ResourceManager.GetString("EachLineInFileMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditAliasesText() As String
            Get
                Return ResourceManager.GetString("EditAliasesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditAllowedStationHoursText() As String
            Get
                Return ResourceManager.GetString("EditAllowedStationHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditClockItemText() As String
            Get
                Return ResourceManager.GetString("EditClockItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditClockText() As String
            Get
                Return ResourceManager.GetString("EditClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditElevenLabsVoiceSettingsText() As String
            Get
                Return ResourceManager.GetString("EditElevenLabsVoiceSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditEmailChannelSettingsText() As String
            Get
                Return ResourceManager.GetString("EditEmailChannelSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditFilePathsText() As String
            Get
                Return ResourceManager.GetString("EditFilePathsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditFutureMoveForValueText() As String
            Get
                Return ResourceManager.GetString("EditFutureMoveForValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditHourInformationText() As String
            Get
                Return ResourceManager.GetString("EditHourInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditItemExportSettingsText() As String
            Get
                Return ResourceManager.GetString("EditItemExportSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditItemText() As String
            Get
                Return ResourceManager.GetString("EditItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditLogItemNotesText() As String
            Get
                Return ResourceManager.GetString("EditLogItemNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemFutureMoveText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemsDetailsWithMediaPreviewOnlyText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemsDetailsWithMediaPreviewOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaItemUsingAnExternalMediaEditorText() As String
            Get
                Return ResourceManager.GetString("EditMediaItemUsingAnExternalMediaEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMediaLocationText() As String
            Get
                Return ResourceManager.GetString("EditMediaLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditMyriadPermissionsText() As String
            Get
                Return ResourceManager.GetString("EditMyriadPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditNotesText() As String
            Get
                Return ResourceManager.GetString("EditNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditorNotOpenedCorrectlyContactBRForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("EditorNotOpenedCorrectlyContactBRForMoreInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditProfilesText() As String
            Get
                Return ResourceManager.GetString("EditProfilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSelectedClockText() As String
            Get
                Return ResourceManager.GetString("EditSelectedClockText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSelectedClockTooltip() As String
            Get
                Return ResourceManager.GetString("EditSelectedClockTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSelectedFutureMoveText() As String
            Get
                Return ResourceManager.GetString("EditSelectedFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSelectedItemText() As String
            Get
                Return ResourceManager.GetString("EditSelectedItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSettingsText() As String
            Get
                Return ResourceManager.GetString("EditSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSimulcastFileLocationSettingsText() As String
            Get
                Return ResourceManager.GetString("EditSimulcastFileLocationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSoftTimeText() As String
            Get
                Return ResourceManager.GetString("EditSoftTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSplitGroupsText() As String
            Get
                Return ResourceManager.GetString("EditSplitGroupsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditSqlConnectionSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("EditSqlConnectionSettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditStationDetailsFeaturesText() As String
            Get
                Return ResourceManager.GetString("EditStationDetailsFeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditStationDetailsText() As String
            Get
                Return ResourceManager.GetString("EditStationDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditTaskTooltip() As String
            Get
                Return ResourceManager.GetString("EditTaskTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditTheSelectedItemUsingTheFullMediaEditorText() As String
            Get
                Return ResourceManager.GetString("EditTheSelectedItemUsingTheFullMediaEditorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditThisClockMenuText() As String
            Get
                Return ResourceManager.GetString("EditThisClockMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGEncoder1Text() As String
            Get
                Return ResourceManager.GetString("EGEncoder1Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
