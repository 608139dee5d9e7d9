Namespace My.Resources

    Partial Public Class PlayoutStringResources

        Public Shared ReadOnly Property MixcloudNotAuthorisedText() As String
            Get
                Return ResourceManager.GetString("MixcloudNotAuthorisedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixDownEntirePadToFileText() As String
            Get
                Return ResourceManager.GetString("MixDownEntirePadToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixDownEntirePadToMediaItemOnMediawallText() As String
            Get
                Return ResourceManager.GetString("MixDownEntirePadToMediaItemOnMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixdownEntirePadToThisMediaItemText() As String
            Get
                Return ResourceManager.GetString("MixdownEntirePadToThisMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixdownToAnAudioFileMenuText() As String
            Get
                Return ResourceManager.GetString("MixdownToAnAudioFileMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixDownToFileText() As String
            Get
                Return ResourceManager.GetString("MixDownToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixdownToMediaItemMenuText() As String
            Get
                Return ResourceManager.GetString("MixdownToMediaItemMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixdownToMediaItemText() As String
            Get
                Return ResourceManager.GetString("MixdownToMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixDownToMediawallText() As String
            Get
                Return ResourceManager.GetString("MixDownToMediawallText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerChannelIdentifiersColonText() As String
            Get
                Return ResourceManager.GetString("MixerChannelIdentifiersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerConnectionsText() As String
            Get
                Return ResourceManager.GetString("MixerConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerInterface0Channel1Text() As String
            Get
                Return ResourceManager.GetString("MixerInterface0Channel1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MixerOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingDownEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingDownEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingDownToFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingDownToFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingItemsText() As String
            Get
                Return ResourceManager.GetString("MixingItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixingLogItemsToFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixingLogItemsToFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixInsertAFileText() As String
            Get
                Return ResourceManager.GetString("MixInsertAFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixInsertAnotherEntireMediaItemText() As String
            Get
                Return ResourceManager.GetString("MixInsertAnotherEntireMediaItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixInsertTheEntirePadMixdownText() As String
            Get
                Return ResourceManager.GetString("MixInsertTheEntirePadMixdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixPasteFromTheSmoothEditClipAreaText() As String
            Get
                Return ResourceManager.GetString("MixPasteFromTheSmoothEditClipAreaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixPastingEllipsisText() As String
            Get
                Return ResourceManager.GetString("MixPastingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixSendText() As String
            Get
                Return ResourceManager.GetString("MixSendText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreAttributesColonText() As String
            Get
                Return ResourceManager.GetString("MoreAttributesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreDetailsColonText() As String
            Get
                Return ResourceManager.GetString("MoreDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreText() As String
            Get
                Return ResourceManager.GetString("MoreText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoreToolsText() As String
            Get
                Return ResourceManager.GetString("MoreToolsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MostrecentplaydatetimeutcFieldCannotBeModifiedText() As String
            Get
                Return ResourceManager.GetString("MostrecentplaydatetimeutcFieldCannotBeModifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveCtrlMText() As String
            Get
                Return ResourceManager.GetString("MoveCtrlMText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveItemsText() As String
            Get
                Return ResourceManager.GetString("MoveItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveItemToAnotherIdMenuText() As String
            Get
                Return ResourceManager.GetString("MoveItemToAnotherIdMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveMediaItemToAnotherItemText() As String
            Get
                Return ResourceManager.GetString("MoveMediaItemToAnotherItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveMediaValueToValueFailedText() As String
            Get
                Return ResourceManager.GetString("MoveMediaValueToValueFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveMediaValueToValueText() As String
            Get
                Return ResourceManager.GetString("MoveMediaValueToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveMenuText() As String
            Get
                Return ResourceManager.GetString("MoveMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveSelectedMediaItemsText() As String
            Get
                Return ResourceManager.GetString("MoveSelectedMediaItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveText() As String
            Get
                Return ResourceManager.GetString("MoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MovingLogItemText() As String
            Get
                Return ResourceManager.GetString("MovingLogItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MovingMediaItem0To1EllipsisText() As String
            Get
                Return ResourceManager.GetString("MovingMediaItem0To1EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MovingMediaItem0To1Text() As String
            Get
                Return ResourceManager.GetString("MovingMediaItem0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MovingMediaItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("MovingMediaItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultiScreenOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MultiScreenOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultiStationModeLicenseAllows0PlaybackText() As String
            Get
                Return ResourceManager.GetString("MultiStationModeLicenseAllows0PlaybackText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MusicbrainzIdColonText() As String
            Get
                Return ResourceManager.GetString("MusicbrainzIdColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MusicBrainzRecordingIDText() As String
            Get
                Return ResourceManager.GetString("MusicBrainzRecordingIDText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MusicDurationColonText() As String
            Get
                Return ResourceManager.GetString("MusicDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustCloseSomeExistingMediaEditorWindowsErrorText() As String
            Get
                Return ResourceManager.GetString("MustCloseSomeExistingMediaEditorWindowsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterAMaximumDurationOfAtLeast1SecondText() As String
            Get
                Return ResourceManager.GetString("MustEnterAMaximumDurationOfAtLeast1SecondText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterAValidBRStationIDText() As String
            Get
                Return ResourceManager.GetString("MustEnterAValidBRStationIDText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterAValidNameForTheNewPresetText() As String
            Get
                Return ResourceManager.GetString("MustEnterAValidNameForTheNewPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterDurationFrom0001To1500SecondsText() As String
            Get
                Return ResourceManager.GetString("MustEnterDurationFrom0001To1500SecondsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterTheProtocolToUseHttpsOrHttpText() As String
            Get
                Return ResourceManager.GetString("MustEnterTheProtocolToUseHttpsOrHttpText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterTheStreamURLForThisStreamText() As String
            Get
                Return ResourceManager.GetString("MustEnterTheStreamURLForThisStreamText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterValidItemTypeEgSongLinkText() As String
            Get
                Return ResourceManager.GetString("MustEnterValidItemTypeEgSongLinkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterValidItemTypeWithExamplesText() As String
            Get
                Return ResourceManager.GetString("MustEnterValidItemTypeWithExamplesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustFillAtLeastOneTitleArtistOrDescriptionLineText() As String
            Get
                Return ResourceManager.GetString("MustFillAtLeastOneTitleArtistOrDescriptionLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSaveThisItemBeforeYouCanAddImagesText() As String
            Get
                Return ResourceManager.GetString("MustSaveThisItemBeforeYouCanAddImagesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSelectASectionOfAudioToExportText() As String
            Get
                Return ResourceManager.GetString("MustSelectASectionOfAudioToExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSelectWhichUserStreamYouWantToUseText() As String
            Get
                Return ResourceManager.GetString("MustSelectWhichUserStreamYouWantToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSpecifyAnActionFromTheFollowingOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyAnActionFromTheFollowingOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSpecifyAutoTrackDatabaseWithExampleText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyAutoTrackDatabaseWithExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSpecifyProfileToUseWithOptionProfileText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyProfileToUseWithOptionProfileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSpecifyWhatToImportFromAutoTrackUsingCommandLineOptionsColonText() As String
            Get
                Return ResourceManager.GetString("MustSpecifyWhatToImportFromAutoTrackUsingCommandLineOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustWaitUntilMediaEditorFinishedOpeningMediaText() As String
            Get
                Return ResourceManager.GetString("MustWaitUntilMediaEditorFinishedOpeningMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustWaitUntilMediaEditorFinishedProcessingMediaText() As String
            Get
                Return ResourceManager.GetString("MustWaitUntilMediaEditorFinishedProcessingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustWaitUntilMediaEditorFinishedSavingMediaText() As String
            Get
                Return ResourceManager.GetString("MustWaitUntilMediaEditorFinishedSavingMediaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MutesAllPlayersUntilUnMutedText() As String
            Get
                Return ResourceManager.GetString("MutesAllPlayersUntilUnMutedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadAdvertManagerV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("MyriadAdvertManagerV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadAutoplayerCouldNotCreateRequiredDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("MyriadAutoplayerCouldNotCreateRequiredDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadAutoplayerPlaylistsText() As String
            Get
                Return ResourceManager.GetString("MyriadAutoplayerPlaylistsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadAutotrackV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("MyriadAutotrackV4SeDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCloudConfiguredToOnlyAllowSigningInWithGaldeLioAccountsPleaseSeeThisHelpArticleText() As String
            Get
                Return ResourceManager.GetString("MyriadCloudConfiguredToOnlyAllowSigningInWithGaldeLioAccountsPleaseSeeThisHelpArt" &
                        "icleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotConnectToConsoleOnThatAddressText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectToConsoleOnThatAddressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotConnectToDRAuronUnitOnThatAddressText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectToDRAuronUnitOnThatAddressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotConnectToRemoteAddress0ConnectionFailedWithResponse12Text() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectToRemoteAddress0ConnectionFailedWithResponse12Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotConnectToSQLServerValueAreYouSureContinuePromptText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotConnectToSQLServerValueAreYouSureContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotFindAnyFurtherValidItemsInLogToUseText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotFindAnyFurtherValidItemsInLogToUseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotLoadProfile0ProfileFailedToLoadWithResponse1Text() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotLoadProfile0ProfileFailedToLoadWithResponse1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotLocateProfile0Text() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotLocateProfile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotLoginToDirectoryInProfile0WithUsernameText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotLoginToDirectoryInProfile0WithUsernameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotOpenDatabase0In1ProfileText() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotOpenDatabase0In1ProfileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotOpenDirectoryInProfile0Text() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotOpenDirectoryInProfile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadCouldNotReadConnectedUsersSecurityPermissionsFromRemoteDatabaseRequestFailedWithResponse0Text() As String
            Get
                Return ResourceManager.GetString("MyriadCouldNotReadConnectedUsersSecurityPermissionsFromRemoteDatabaseRequestFailedWithR" &
                        "esponse0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDatabase0CouldNotBeOpenedText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabase0CouldNotBeOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDatabaseHousekeepingText() As String
            Get
                Return ResourceManager.GetString("MyriadDatabaseHousekeepingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDataPathTotalSizeParenthesesText() As String
            Get
                Return ResourceManager.GetString("MyriadDataPathTotalSizeParenthesesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadDebugStatusText() As String
            Get
                Return ResourceManager.GetString("MyriadDebugStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadHasDetectedThatArtistYouHaveEntered0MightActuallyBeNames2OrMoreArtistsJoinedTogetherText() As String
            Get
                Return ResourceManager.GetString("MyriadHasDetectedThatArtistYouHaveEntered0MightActuallyBeNames2OrMoreArtistsJoinedToget" &
                        "herText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadHasDetectedThatArtistYouHaveEntered0MightActuallyBeNames2OrMoreArtistsJoinedTogetherWouldYouLikeMyriadToSplitThisTextUpForYouSetDisplayByCorrectlyQuestionText() As String
            Get
                Return ResourceManager.GetString("MyriadHasDetectedThatArtistYouHaveEntered0MightActuallyBeNames2OrMoreArtistsJoinedToget" &
                        "herWouldYouLikeMyriadToSplitThisTextUpForYouSetDisplayByCorrectlyQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadNeedsToKnowALittleAboutYourStationText() As String
            Get
                Return ResourceManager.GetString("MyriadNeedsToKnowALittleAboutYourStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayerChannelIdentifierOnePerRowText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayerChannelIdentifierOnePerRowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutDebugStatusMenuText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutDebugStatusMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutKeyboardShortcutsText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutKeyboardShortcutsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutLocalSyncAppSettingsWindowTitleText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutLocalSyncAppSettingsWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutLocalSyncWindowTitleText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutLocalSyncWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutMonitorV6ByGaldeLioText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutMonitorV6ByGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutRemoteV6ByGaldeLioText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutRemoteV6ByGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutStatusMenuText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutStatusMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutV6ByGaldeLioText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutV6ByGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleApplicationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleColonText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleManagementText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleMenuText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleOptionsText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadScheduleV6ByGaldeLioText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleV6ByGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadServerUnavailableFurtherAttemptsToSyncWillContinueText() As String
            Get
                Return ResourceManager.GetString("MyriadServerUnavailableFurtherAttemptsToSyncWillContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadWillAutomaticallyIncreaseOrDecreaseVolumeEntireRecordingToPreventBigChangesInVolumeText() As String
            Get
                Return ResourceManager.GetString("MyriadWillAutomaticallyIncreaseOrDecreaseVolumeEntireRecordingToPreventBigChangesInVolum" &
                        "eText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadWillScanEndRecordingAutomaticallySetPointThatNextItemWillBeStartedText() As String
            Get
                Return ResourceManager.GetString("MyriadWillScanEndRecordingAutomaticallySetPointThatNextItemWillBeStartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadWillScanEntireRecordingDynamicallyAdjustAudioLevelsText() As String
            Get
                Return ResourceManager.GetString("MyriadWillScanEntireRecordingDynamicallyAdjustAudioLevelsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadWillUseMediaEngineHostApplication2Text() As String
            Get
                Return ResourceManager.GetString("MyriadWillUseMediaEngineHostApplication2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadWillUseMediaEngineHostApplicationText() As String
            Get
                Return ResourceManager.GetString("MyriadWillUseMediaEngineHostApplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MySecurityText() As String
            Get
                Return ResourceManager.GetString("MySecurityText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NavigationText() As String
            Get
                Return ResourceManager.GetString("NavigationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeedToSaveAudioBeforeItCanBeScannedText() As String
            Get
                Return ResourceManager.GetString("NeedToSaveAudioBeforeItCanBeScannedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeedToSpecifyAnAudioEditorInApplicationSettingsText() As String
            Get
                Return ResourceManager.GetString("NeedToSpecifyAnAudioEditorInApplicationSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeedToSpecifyDatabaseToOpenUsingCommandLineExampleText() As String
            Get
                Return ResourceManager.GetString("NeedToSpecifyDatabaseToOpenUsingCommandLineExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkAddressForPlayoutLocationCouldNotBeDeterminedText() As String
            Get
                Return ResourceManager.GetString("NetworkAddressForPlayoutLocationCouldNotBeDeterminedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkAddressForSelectedLocationCouldNotBeDeterminedText() As String
            Get
                Return ResourceManager.GetString("NetworkAddressForSelectedLocationCouldNotBeDeterminedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkNameColonText() As String
            Get
                Return ResourceManager.GetString("NetworkNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkSetsText() As String
            Get
                Return ResourceManager.GetString("NetworkSetsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NetworkUnknownSetTypeText() As String
            Get
                Return ResourceManager.GetString("NetworkUnknownSetTypeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeverAskAgainText() As String
            Get
                Return ResourceManager.GetString("NeverAskAgainText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property New0PacketText() As String
            Get
                Return ResourceManager.GetString("New0PacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewItemText() As String
            Get
                Return ResourceManager.GetString("NewItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewJumpButtonText() As String
            Get
                Return ResourceManager.GetString("NewJumpButtonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewLayoutText() As String
            Get
                Return ResourceManager.GetString("NewLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewLengthColonText() As String
            Get
                Return ResourceManager.GetString("NewLengthColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewLengthOfTheAudioColonText() As String
            Get
                Return ResourceManager.GetString("NewLengthOfTheAudioColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewMediaPacketText() As String
            Get
                Return ResourceManager.GetString("NewMediaPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewMenuText() As String
            Get
                Return ResourceManager.GetString("NewMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewPacketText() As String
            Get
                Return ResourceManager.GetString("NewPacketText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewPadCtrlNText() As String
            Get
                Return ResourceManager.GetString("NewPadCtrlNText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewPlaylistEllipsisText() As String
            Get
                Return ResourceManager.GetString("NewPlaylistEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSearchText() As String
            Get
                Return ResourceManager.GetString("NewSearchText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewStationCreatedInRemoteDatabaseNeedToUseMyriadOnRemoteSystemToAddStationEnablerBeforeCanBeUsedText() As String
            Get
                Return ResourceManager.GetString("NewStationCreatedInRemoteDatabaseNeedToUseMyriadOnRemoteSystemToAddStationEnablerBeforeC" &
                        "anBeUsedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewValueText() As String
            Get
                Return ResourceManager.GetString("NewValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewVoiceLinkExternalReferenceText() As String
            Get
                Return ResourceManager.GetString("NewVoiceLinkExternalReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Next01WithBracketsText() As String
            Get
                Return ResourceManager.GetString("Next01WithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextAvailableInRangeText() As String
            Get
                Return ResourceManager.GetString("NextAvailableInRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextEmptyText() As String
            Get
                Return ResourceManager.GetString("NextEmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextHourMenuText() As String
            Get
                Return ResourceManager.GetString("NextHourMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextItemColon012Text() As String
            Get
                Return ResourceManager.GetString("NextItemColon012Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextItemColon01Text() As String
            Get
                Return ResourceManager.GetString("NextItemColon01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextItemColonText() As String
            Get
                Return ResourceManager.GetString("NextItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextTimeItemDateTimeColonText() As String
            Get
                Return ResourceManager.GetString("NextTimeItemDateTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NextToPlayText() As String
            Get
                Return ResourceManager.GetString("NextToPlayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAccessTokenProvidedText() As String
            Get
                Return ResourceManager.GetString("NoAccessTokenProvidedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAnalysisProvidedToPopulateText() As String
            Get
                Return ResourceManager.GetString("NoAnalysisProvidedToPopulateText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoArtistGroupsWereFoundToImportText() As String
            Get
                Return ResourceManager.GetString("NoArtistGroupsWereFoundToImportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAssignmentSetSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoAssignmentSetSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAssignmentSetWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoAssignmentSetWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAttributesSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoAttributesSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAttributesWereFoundForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("NoAttributesWereFoundForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAttributeTypesWereFoundText() As String
            Get
                Return ResourceManager.GetString("NoAttributeTypesWereFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAudioEngineLoaded0Text() As String
            Get
                Return ResourceManager.GetString("NoAudioEngineLoaded0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAvailableMediaIdsInVTRangeMessageText() As String
            Get
                Return ResourceManager.GetString("NoAvailableMediaIdsInVTRangeMessageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAvailableMediaItemsCouldBeFoundInRangeSText() As String
            Get
                Return ResourceManager.GetString("NoAvailableMediaItemsCouldBeFoundInRangeSText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAvailableMediaItemsCouldBeFoundInSpecifiedRangeText() As String
            Get
                Return ResourceManager.GetString("NoAvailableMediaItemsCouldBeFoundInSpecifiedRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAvailableMediaItemsCouldBeFoundInYourPersonalRangeText() As String
            Get
                Return ResourceManager.GetString("NoAvailableMediaItemsCouldBeFoundInYourPersonalRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoAzureMessagingProviderText() As String
            Get
                Return ResourceManager.GetString("NoAzureMessagingProviderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoBreaksFoundText() As String
            Get
                Return ResourceManager.GetString("NoBreaksFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCategoriesWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoCategoriesWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoChangesText() As String
            Get
                Return ResourceManager.GetString("NoChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoClockSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoClockWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoClockWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCmdLineLogReferenceSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoCmdLineLogReferenceSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCodeProvidedErrorText() As String
            Get
                Return ResourceManager.GetString("NoCodeProvidedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConfigurationTemplateSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoConfigurationTemplateSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoConnectionsWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoConnectionsWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoContactWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoContactWasSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCueFileContentsSpecifiedText() As String
            Get
                Return ResourceManager.GetString("NoCueFileContentsSpecifiedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCustomFieldTypesWereSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoCustomFieldTypesWereSuppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoCustomGainBeingAppliedText() As String
            Get
                Return ResourceManager.GetString("NoCustomGainBeingAppliedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDatabaseOpenedText() As String
            Get
                Return ResourceManager.GetString("NoDatabaseOpenedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoEnablerCodeWasFoundForSpecifiedStationText() As String
            Get
                Return ResourceManager.GetString("NoEnablerCodeWasFoundForSpecifiedStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoExporttypeWasSuppliedText() As String
            Get
                Return ResourceManager.GetString("NoExporttypeWasSuppliedText", resourceCulture)
            End Get
        End Property

    End Class

End Namespace
