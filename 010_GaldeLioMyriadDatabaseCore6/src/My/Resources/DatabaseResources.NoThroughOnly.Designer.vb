Namespace My.Resources

    Partial Public Class DatabaseResources

        Public Shared ReadOnly Property NoAdvertSchedulingParametersWereSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoAdvertSchedulingParametersWereSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoArtistGroupIdText() As String
            Get
                Return ResourceManager.GetString("NoArtistGroupIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoArtistInformationSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoArtistInformationSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoArtistInformationWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoArtistInformationWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoArtistNameSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoArtistNameSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAttributesFoundText() As String
            Get
                Return ResourceManager.GetString("NoAttributesFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAutoTrackDatabaseNameText() As String
            Get
                Return ResourceManager.GetString("NoAutoTrackDatabaseNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAzureStationKeySuppliedText() As String
            Get
                Return ResourceManager.GetString("NoAzureStationKeySuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockAssignmentSetFoundForThisDateWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NoClockAssignmentSetFoundForThisDateWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockAssignmentSetsFoundText() As String
            Get
                Return ResourceManager.GetString("NoClockAssignmentSetsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockObjectText() As String
            Get
                Return ResourceManager.GetString("NoClockObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockOrSettingsProvidedText() As String
            Get
                Return ResourceManager.GetString("NoClockOrSettingsProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockReferenceOrGuidSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoClockReferenceOrGuidSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockSpecifiedFor0Text() As String
            Get
                Return ResourceManager.GetString("NoClockSpecifiedFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoClockSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConnectionSettingsFoundText() As String
            Get
                Return ResourceManager.GetString("NoConnectionSettingsFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConnectionToDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoConnectionToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConnectionToSecurityDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoConnectionToSecurityDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCopyParametersText() As String
            Get
                Return ResourceManager.GetString("NoCopyParametersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCredentialFoundWithReference0Text() As String
            Get
                Return ResourceManager.GetString("NoCredentialFoundWithReference0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseConnectionSettingsText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseConnectionSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseCurrentlyOpenText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseCurrentlyOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseNameSpecifiedFailureText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseNameSpecifiedFailureText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseObjectText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseOpenText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseOpenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseSpecifiedCouldNotDetermineCorrectDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseSpecifiedCouldNotDetermineCorrectDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseSuppliedContactBRForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseSuppliedContactBRForMoreInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDestinationLogText() As String
            Get
                Return ResourceManager.GetString("NoDestinationLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDestinationMediaAttributeSelectedText() As String
            Get
                Return ResourceManager.GetString("NoDestinationMediaAttributeSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDestinationMediaIdAllocatedText() As String
            Get
                Return ResourceManager.GetString("NoDestinationMediaIdAllocatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDirectorySpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoDirectorySpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDownloadServersReturnedForThisTrackText() As String
            Get
                Return ResourceManager.GetString("NoDownloadServersReturnedForThisTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDownloadUrlAvailableText() As String
            Get
                Return ResourceManager.GetString("NoDownloadUrlAvailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDuplicatesFoundText() As String
            Get
                Return ResourceManager.GetString("NoDuplicatesFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoExtraFeaturesEnabledText() As String
            Get
                Return ResourceManager.GetString("NoExtraFeaturesEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoFileLocationsHaveBeenSetForExportText() As String
            Get
                Return ResourceManager.GetString("NoFileLocationsHaveBeenSetForExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoGuidSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoGuidSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoHourFoundFor0Text() As String
            Get
                Return ResourceManager.GetString("NoHourFoundFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIdsRequestedText() As String
            Get
                Return ResourceManager.GetString("NoIdsRequestedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIlmDetailsProvidedText() As String
            Get
                Return ResourceManager.GetString("NoIlmDetailsProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIlmTrackInformationFoundText() As String
            Get
                Return ResourceManager.GetString("NoIlmTrackInformationFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIlmUserInformationFoundText() As String
            Get
                Return ResourceManager.GetString("NoIlmUserInformationFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoImportDatabaseFilenameSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoImportDatabaseFilenameSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemGuidProvidedText() As String
            Get
                Return ResourceManager.GetString("NoItemGuidProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereAddedToListToImportText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereAddedToListToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereFoundInLogFileText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereFoundInLogFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemsWereReadFromLogText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereReadFromLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoItemText() As String
            Get
                Return ResourceManager.GetString("NoItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLicenseFound0AllLicensedFeaturesDisabledText() As String
            Get
                Return ResourceManager.GetString("NoLicenseFound0AllLicensedFeaturesDisabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLocalPathSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoLocalPathSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogFileSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoLogFileSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogFoundForStationId0Text() As String
            Get
                Return ResourceManager.GetString("NoLogFoundForStationId0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogitemSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLogitemSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogItemsWereFoundToImportInto0DoYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("NoLogItemsWereFoundToImportInto0DoYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogItemsWereReadFromFileText() As String
            Get
                Return ResourceManager.GetString("NoLogItemsWereReadFromFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLogSequenceBaseSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoLogSequenceBaseSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMassChangeParametersWereSuppliedSoThereWereNoChangesToMakeText() As String
            Get
                Return ResourceManager.GetString("NoMassChangeParametersWereSuppliedSoThereWereNoChangesToMakeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaCustomFieldTypesSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaCustomFieldTypesSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaFileToExportText() As String
            Get
                Return ResourceManager.GetString("NoMediaFileToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaidsListObjectSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaidsListObjectSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIdsSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMediaIdsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaidsSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaidsSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaIDSuppliedContactBRForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("NoMediaIDSuppliedContactBRForMoreInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemAndOrFilenameSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemAndOrFilenameSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaItemsWereSelectedText() As String
            Get
                Return ResourceManager.GetString("NoMediaItemsWereSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaOrInformationFilesInTransportFileText() As String
            Get
                Return ResourceManager.GetString("NoMediaOrInformationFilesInTransportFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMediaRangesFoundFor0Text() As String
            Get
                Return ResourceManager.GetString("NoMediaRangesFoundFor0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMyriaddatabaseObjectText() As String
            Get
                Return ResourceManager.GetString("NoMyriaddatabaseObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMyriadDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("NoMyriadDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoMyriadDatabaseWasSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoMyriadDatabaseWasSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIxdeLinDatabaseSelectedText() As String
            Get
                Return ResourceManager.GetString("NoIxdeLinDatabaseSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoIxdeLinDatabasesOnThisSqlServerText() As String
            Get
                Return ResourceManager.GetString("NoIxdeLinDatabasesOnThisSqlServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoneHeldText() As String
            Get
                Return ResourceManager.GetString("NoneHeldText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoneSlashHeldText() As String
            Get
                Return ResourceManager.GetString("NoneSlashHeldText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NonLogText() As String
            Get
                Return ResourceManager.GetString("NonLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NonScheduledHourWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NonScheduledHourWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoOpenDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoOpenDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPacketNameText() As String
            Get
                Return ResourceManager.GetString("NoPacketNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPacketsSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoPacketsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPacketText() As String
            Get
                Return ResourceManager.GetString("NoPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoParametersProvidedText() As String
            Get
                Return ResourceManager.GetString("NoParametersProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoParametersSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoParametersSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoParametersWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoParametersWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoParamsSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoParamsSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPasswordSetText() As String
            Get
                Return ResourceManager.GetString("NoPasswordSetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToDeleteItemText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToDeleteItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToDestinationMediaIdText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToDestinationMediaIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditDestinationItemText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditDestinationItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionsToEditSourceItemText() As String
            Get
                Return ResourceManager.GetString("NoPermissionsToEditSourceItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPersonalMediaRangeSetOrLoggedInUserText() As String
            Get
                Return ResourceManager.GetString("NoPersonalMediaRangeSetOrLoggedInUserText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPlayLogsWereAvailableForSpecifiedFiltersText() As String
            Get
                Return ResourceManager.GetString("NoPlayLogsWereAvailableForSpecifiedFiltersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPlayoutLogForStationText() As String
            Get
                Return ResourceManager.GetString("NoPlayoutLogForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPlayoutLogFoundForStationText() As String
            Get
                Return ResourceManager.GetString("NoPlayoutLogFoundForStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPlaysPreviousNextDayText() As String
            Get
                Return ResourceManager.GetString("NoPlaysPreviousNextDayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPodcastProviderSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoPodcastProviderSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPodcastUrlSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoPodcastUrlSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPredictionsToPopulateText() As String
            Get
                Return ResourceManager.GetString("NoPredictionsToPopulateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoReferenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoReferenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRemotePathSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoRemotePathSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalisationModeColonText() As String
            Get
                Return ResourceManager.GetString("NormalisationModeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseAudioFilesAfterImportText() As String
            Get
                Return ResourceManager.GetString("NormaliseAudioFilesAfterImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseText() As String
            Get
                Return ResourceManager.GetString("NormaliseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormaliseToColonText() As String
            Get
                Return ResourceManager.GetString("NormaliseToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRowsWereDeletedText() As String
            Get
                Return ResourceManager.GetString("NoRowsWereDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRowsWereUpdatedText() As String
            Get
                Return ResourceManager.GetString("NoRowsWereUpdatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoScheduledLogsAvailableWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NoScheduledLogsAvailableWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSchedulingParametersText() As String
            Get
                Return ResourceManager.GetString("NoSchedulingParametersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSearchParametersProvidedText() As String
            Get
                Return ResourceManager.GetString("NoSearchParametersProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoServiceEndpointSpecifiedInAzureSettingsText() As String
            Get
                Return ResourceManager.GetString("NoServiceEndpointSpecifiedInAzureSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSetsTypeSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoSetsTypeSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSettingsAvailableForThisFutureMoveText() As String
            Get
                Return ResourceManager.GetString("NoSettingsAvailableForThisFutureMoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSettingsObjectText() As String
            Get
                Return ResourceManager.GetString("NoSettingsObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSourceLogText() As String
            Get
                Return ResourceManager.GetString("NoSourceLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStartOrEndSequenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoStartOrEndSequenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStartOrEndSequenceSuppliedWhenCallingReaditemsasyncText() As String
            Get
                Return ResourceManager.GetString("NoStartOrEndSequenceSuppliedWhenCallingReaditemsasyncText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationAttributesText() As String
            Get
                Return ResourceManager.GetString("NoStationAttributesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationCouldBeFoundInRemoteDatabaseThatMatchedLocalStationText() As String
            Get
                Return ResourceManager.GetString("NoStationCouldBeFoundInRemoteDatabaseThatMatchedLocalStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationEnablerInstalledText() As String
            Get
                Return ResourceManager.GetString("NoStationEnablerInstalledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationInformationSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoStationInformationSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationInfoText() As String
            Get
                Return ResourceManager.GetString("NoStationInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationReferenceSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoStationReferenceSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationSelectedText() As String
            Get
                Return ResourceManager.GetString("NoStationSelectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStationsWereReadFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoStationsWereReadFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoStatusInformationText() As String
            Get
                Return ResourceManager.GetString("NoStatusInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSuchMediaFileText() As String
            Get
                Return ResourceManager.GetString("NoSuchMediaFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSuchMediaItemText() As String
            Get
                Return ResourceManager.GetString("NoSuchMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTaskInformationSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoTaskInformationSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTaskSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoTaskSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotAssignedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotAssignedWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotConfiguredText() As String
            Get
                Return ResourceManager.GetString("NotConfiguredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteCacheLocationMustBeStoredOnLocalDriveText() As String
            Get
                Return ResourceManager.GetString("NoteCacheLocationMustBeStoredOnLocalDriveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotEnabledText() As String
            Get
                Return ResourceManager.GetString("NotEnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteOnlySingleFileWillBeExportedFilenameWillBeBasedOnFirstDayHourToBeExportedText() As String
            Get
                Return ResourceManager.GetString("NoteOnlySingleFileWillBeExportedFilenameWillBeBasedOnFirstDayHourToBeExportedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteScheduleCountBasedFutureMovesAreNotPerformedWhenSchedulingChildOrTrainingStationsText() As String
            Get
                Return ResourceManager.GetString("NoteScheduleCountBasedFutureMovesAreNotPerformedWhenSchedulingChildOrTrainingStationsTe" & _
                        "xt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteThisMustMatchExternalReferenceSetInEncoderSettingsWindowText() As String
            Get
                Return ResourceManager.GetString("NoteThisMustMatchExternalReferenceSetInEncoderSettingsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteThisMustMatchOcpStationReferenceSetInMyriadOcpStationSettingsWindowText() As String
            Get
                Return ResourceManager.GetString("NoteThisMustMatchOcpStationReferenceSetInMyriadOcpStationSettingsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteThisRequiresWriteAnyNowPlayingInformationToCueFileOptionToBeTurnedOnTooltip() As String
            Get
                Return ResourceManager.GetString("NoteThisRequiresWriteAnyNowPlayingInformationToCueFileOptionToBeTurnedOnTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoteYouMustSaveNewStationBeforeYouCanAddAnEnablerCodeText() As String
            Get
                Return ResourceManager.GetString("NoteYouMustSaveNewStationBeforeYouCanAddAnEnablerCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotPlayedText() As String
            Get
                Return ResourceManager.GetString("NotPlayedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTracksToImportText() As String
            Get
                Return ResourceManager.GetString("NoTracksToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoTransactionObjectText() As String
            Get
                Return ResourceManager.GetString("NoTransactionObjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotScheduledText() As String
            Get
                Return ResourceManager.GetString("NotScheduledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotScheduledWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NotScheduledWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotSupportedInAzureModeText() As String
            Get
                Return ResourceManager.GetString("NotSupportedInAzureModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotValidStationIdText() As String
            Get
                Return ResourceManager.GetString("NotValidStationIdText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotValidStationText() As String
            Get
                Return ResourceManager.GetString("NotValidStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUserSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoUserSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidDatesOrBreaksWereSubmittedToBeWrittenToDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoValidDatesOrBreaksWereSubmittedToBeWrittenToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValidDatesWereSubmittedToBeRemovedFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("NoValidDatesWereSubmittedToBeRemovedFromDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoValueFilesInValueText() As String
            Get
                Return ResourceManager.GetString("NoValueFilesInValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoVoiceTrackText() As String
            Get
                Return ResourceManager.GetString("NoVoiceTrackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingInformationForThisStationCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("NowPlayingInformationForThisStationCouldNotBeFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingInformationFromParentStationBeingOverridenBySplitText() As String
            Get
                Return ResourceManager.GetString("NowPlayingInformationFromParentStationBeingOverridenBySplitText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingItemColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingOverrideItemColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingOverrideItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NowPlayingShowInformationColonText() As String
            Get
                Return ResourceManager.GetString("NowPlayingShowInformationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberDaysAfterScheduledPlayoutToSetVoiceLinksToBeDeletedColonText() As String
            Get
                Return ResourceManager.GetString("NumberDaysAfterScheduledPlayoutToSetVoiceLinksToBeDeletedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursAheadToLookForHookableItemsColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursAheadToLookForHookableItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursToCopyColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursToCopyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberHoursWithVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("NumberHoursWithVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfLinksText() As String
            Get
                Return ResourceManager.GetString("NumberOfLinksText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberOfSongsText() As String
            Get
                Return ResourceManager.GetString("NumberOfSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberSongsText() As String
            Get
                Return ResourceManager.GetString("NumberSongsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NumberUnscheduledItemsText() As String
            Get
                Return ResourceManager.GetString("NumberUnscheduledItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OcpStationReferenceText() As String
            Get
                Return ResourceManager.GetString("OcpStationReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OkAbsolutelyLastChanceText() As String
            Get
                Return ResourceManager.GetString("OkAbsolutelyLastChanceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirControlAndConnectionsTabCaptionText() As String
            Get
                Return ResourceManager.GetString("OnAirControlAndConnectionsTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirControlInfoWasNotWrittenToDatabaseText() As String
            Get
                Return ResourceManager.GetString("OnAirControlInfoWasNotWrittenToDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirControllerColonText() As String
            Get
                Return ResourceManager.GetString("OnAirControllerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirControlOptionsColonText() As String
            Get
                Return ResourceManager.GetString("OnAirControlOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirLocationColonText() As String
            Get
                Return ResourceManager.GetString("OnAirLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnAirOnlyText() As String
            Get
                Return ResourceManager.GetString("OnAirOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneMediaItemText() As String
            Get
                Return ResourceManager.GetString("OneMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneOrMoreItemsIn0HourAreSetToAskWhatYearDoYouWantToUseQuestionText() As String
            Get
                Return ResourceManager.GetString("OneOrMoreItemsIn0HourAreSetToAskWhatYearDoYouWantToUseQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyAdvertsSpotsText() As String
            Get
                Return ResourceManager.GetString("OnlyAdvertsSpotsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyFilesThatContainValidMediaIdNumberAtEndQuestionText() As String
            Get
                Return ResourceManager.GetString("OnlyFilesThatContainValidMediaIdNumberAtEndQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyFtpOrFtpsProtocolsAreSupportedWhenExportingLogFilesToAnFtpServerText() As String
            Get
                Return ResourceManager.GetString("OnlyFtpOrFtpsProtocolsAreSupportedWhenExportingLogFilesToAnFtpServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyHoursMarkedInGreenBelowWillBeAlteredColonText() As String
            Get
                Return ResourceManager.GetString("OnlyHoursMarkedInGreenBelowWillBeAlteredColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyReorganiseRebuildIndexesThatHaveMoreThanColonText() As String
            Get
                Return ResourceManager.GetString("OnlyReorganiseRebuildIndexesThatHaveMoreThanColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyReplaceMediaFileItemKeepingAllExistingTitlingSchedulingInformationText() As String
            Get
                Return ResourceManager.GetString("OnlyReplaceMediaFileItemKeepingAllExistingTitlingSchedulingInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyShowItemsPlayOnAirTooltip() As String
            Get
                Return ResourceManager.GetString("OnlyShowItemsPlayOnAirTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForAdvertsSpotsText() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForAdvertsSpotsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForBasicMediaItemsTooltip() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForBasicMediaItemsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyStatisticsForLinksText() As String
            Get
                Return ResourceManager.GetString("OnlyStatisticsForLinksText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
