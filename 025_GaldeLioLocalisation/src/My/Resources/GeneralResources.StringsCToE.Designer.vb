Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Public Class GeneralResources

        Public Shared ReadOnly Property ConnectedToText() As String
            Get
                Return ResourceManager.GetString("ConnectedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingText() As String
            Get
                Return ResourceManager.GetString("ConnectingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToEventNotificationProviderCompletedText() As String
            Get
                Return ResourceManager.GetString("ConnectingToEventNotificationProviderCompletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToEventNotificationProviderEllipsisText() As String
            Get
                Return ResourceManager.GetString("ConnectingToEventNotificationProviderEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToEventNotificationProviderText() As String
            Get
                Return ResourceManager.GetString("ConnectingToEventNotificationProviderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToTcpSocketOn01Error2Text() As String
            Get
                Return ResourceManager.GetString("ConnectingToTcpSocketOn01Error2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToText() As String
            Get
                Return ResourceManager.GetString("ConnectingToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectingToValueErrorText() As String
            Get
                Return ResourceManager.GetString("ConnectingToValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionBasicsColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionBasicsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionStateColonText() As String
            Get
                Return ResourceManager.GetString("ConnectionStateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionsText() As String
            Get
                Return ResourceManager.GetString("ConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectionTestSucceededText() As String
            Get
                Return ResourceManager.GetString("ConnectionTestSucceededText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectText() As String
            Get
                Return ResourceManager.GetString("ConnectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectTimeColonText() As String
            Get
                Return ResourceManager.GetString("ConnectTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConnectTo0ColonText() As String
            Get
                Return ResourceManager.GetString("ConnectTo0ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactSysAdminOrGaldeLioText() As String
            Get
                Return ResourceManager.GetString("ContactSysAdminOrGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactSysAdminText() As String
            Get
                Return ResourceManager.GetString("ContactSysAdminText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContentOrderText() As String
            Get
                Return ResourceManager.GetString("ContentOrderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContinuePendingText() As String
            Get
                Return ResourceManager.GetString("ContinuePendingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContinueText() As String
            Get
                Return ResourceManager.GetString("ContinueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ControllerColonText() As String
            Get
                Return ResourceManager.GetString("ControllerColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopiedFromText() As String
            Get
                Return ResourceManager.GetString("CopiedFromText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFile0ErrorText() As String
            Get
                Return ResourceManager.GetString("CopyingFile0ErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingFilesText() As String
            Get
                Return ResourceManager.GetString("CopyingFilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLatestVersionOfNewsCMSPublishingAppErrorText() As String
            Get
                Return ResourceManager.GetString("CopyingLatestVersionOfNewsCMSPublishingAppErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyingLayoutFile0To1Text() As String
            Get
                Return ResourceManager.GetString("CopyingLayoutFile0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMenuText() As String
            Get
                Return ResourceManager.GetString("CopyMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyOfText() As String
            Get
                Return ResourceManager.GetString("CopyOfText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyrightText() As String
            Get
                Return ResourceManager.GetString("CopyrightText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyText() As String
            Get
                Return ResourceManager.GetString("CopyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyToClipboardTooltip() As String
            Get
                Return ResourceManager.GetString("CopyToClipboardTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDeleteListFile0ColonText() As String
            Get
                Return ResourceManager.GetString("CouldNotDeleteListFile0ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotDownloadTrafficInformationFromHereComText() As String
            Get
                Return ResourceManager.GetString("CouldNotDownloadTrafficInformationFromHereComText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotFindResConfigToolIn0Text() As String
            Get
                Return ResourceManager.GetString("CouldNotFindResConfigToolIn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotLockFile0AfterTries1Text() As String
            Get
                Return ResourceManager.GetString("CouldNotLockFile0AfterTries1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotReadApplicationStatusText() As String
            Get
                Return ResourceManager.GetString("CouldNotReadApplicationStatusText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldntExclusivelyLockFile0Text() As String
            Get
                Return ResourceManager.GetString("CouldntExclusivelyLockFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CountColonText() As String
            Get
                Return ResourceManager.GetString("CountColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CountText() As String
            Get
                Return ResourceManager.GetString("CountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateCategoryText() As String
            Get
                Return ResourceManager.GetString("CreateCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatedText() As String
            Get
                Return ResourceManager.GetString("CreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewEmptyLayoutText() As String
            Get
                Return ResourceManager.GetString("CreateNewEmptyLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateVirtualCategoryUsingItemsFromTheseCategoriesColonText() As String
            Get
                Return ResourceManager.GetString("CreateVirtualCategoryUsingItemsFromTheseCategoriesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingConnectionTo0Text() As String
            Get
                Return ResourceManager.GetString("CreatingConnectionTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingFolder0ToMoveFile1IntoText() As String
            Get
                Return ResourceManager.GetString("CreatingFolder0ToMoveFile1IntoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingImportSummaryForFailedColonText() As String
            Get
                Return ResourceManager.GetString("CreatingImportSummaryForFailedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingLogFilePath0Text() As String
            Get
                Return ResourceManager.GetString("CreatingLogFilePath0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingPreviewsErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingPreviewsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingRequestToSqlServerToBeNotifiedChangesTo01Text() As String
            Get
                Return ResourceManager.GetString("CreatingRequestToSqlServerToBeNotifiedChangesTo01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingTheFileLocationValueErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingTheFileLocationValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CuedText() As String
            Get
                Return ResourceManager.GetString("CuedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentActionColonText() As String
            Get
                Return ResourceManager.GetString("CurrentActionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentExitCode0Text() As String
            Get
                Return ResourceManager.GetString("CurrentExitCode0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLicenseColonText() As String
            Get
                Return ResourceManager.GetString("CurrentLicenseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLicenseDetailsColonText() As String
            Get
                Return ResourceManager.GetString("CurrentLicenseDetailsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLicenseKeyExpiryColonText() As String
            Get
                Return ResourceManager.GetString("CurrentLicenseKeyExpiryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentLicenseTypeColonText() As String
            Get
                Return ResourceManager.GetString("CurrentLicenseTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentlyColonValueText() As String
            Get
                Return ResourceManager.GetString("CurrentlyColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CurrentPasswordColonText() As String
            Get
                Return ResourceManager.GetString("CurrentPasswordColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Custom1Text() As String
            Get
                Return ResourceManager.GetString("Custom1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Custom2Text() As String
            Get
                Return ResourceManager.GetString("Custom2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Custom3Text() As String
            Get
                Return ResourceManager.GetString("Custom3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomAbbreviatedText() As String
            Get
                Return ResourceManager.GetString("CustomAbbreviatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomBlueskyHostText() As String
            Get
                Return ResourceManager.GetString("CustomBlueskyHostText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomColourEllipsisText() As String
            Get
                Return ResourceManager.GetString("CustomColourEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CustomGainBeingAppliedDBText() As String
            Get
                Return ResourceManager.GetString("CustomGainBeingAppliedDBText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CutText() As String
            Get
                Return ResourceManager.GetString("CutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DashboardViewText() As String
            Get
                Return ResourceManager.GetString("DashboardViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseConnectionColonText() As String
            Get
                Return ResourceManager.GetString("DatabaseConnectionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseNameText() As String
            Get
                Return ResourceManager.GetString("DatabaseNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseText() As String
            Get
                Return ResourceManager.GetString("DatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataWillNotBeAccessibleByAnyOtherComputersAndNotEasilyMigratedText() As String
            Get
                Return ResourceManager.GetString("DataWillNotBeAccessibleByAnyOtherComputersAndNotEasilyMigratedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DayText() As String
            Get
                Return ResourceManager.GetString("DayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DecibelAbbrText() As String
            Get
                Return ResourceManager.GetString("DecibelAbbrText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DefaultFeaturesText() As String
            Get
                Return ResourceManager.GetString("DefaultFeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DelayBetweenReadWriteRetriesSecondsColonText() As String
            Get
                Return ResourceManager.GetString("DelayBetweenReadWriteRetriesSecondsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteCategoryMenuText() As String
            Get
                Return ResourceManager.GetString("DeleteCategoryMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSelectedPresetTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedPresetTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteText() As String
            Get
                Return ResourceManager.GetString("DeleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteTheFilePromptText() As String
            Get
                Return ResourceManager.GetString("DeleteTheFilePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteThisImageText() As String
            Get
                Return ResourceManager.GetString("DeleteThisImageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteUnusedText() As String
            Get
                Return ResourceManager.GetString("DeleteUnusedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingExistingLayoutFile0Text() As String
            Get
                Return ResourceManager.GetString("DeletingExistingLayoutFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingLayout0Text() As String
            Get
                Return ResourceManager.GetString("DeletingLayout0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DescriptionColonText() As String
            Get
                Return ResourceManager.GetString("DescriptionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DescriptionsText() As String
            Get
                Return ResourceManager.GetString("DescriptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DescriptionText() As String
            Get
                Return ResourceManager.GetString("DescriptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeselectAllText() As String
            Get
                Return ResourceManager.GetString("DeselectAllText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationColonText() As String
            Get
                Return ResourceManager.GetString("DestinationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationFileColonText() As String
            Get
                Return ResourceManager.GetString("DestinationFileColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationOptionsText() As String
            Get
                Return ResourceManager.GetString("DestinationOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DestinationText() As String
            Get
                Return ResourceManager.GetString("DestinationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DetailsText() As String
            Get
                Return ResourceManager.GetString("DetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceColonText() As String
            Get
                Return ResourceManager.GetString("DeviceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeviceNameColon0Text() As String
            Get
                Return ResourceManager.GetString("DeviceNameColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectorySettingsChangedReloadingSettingsText() As String
            Get
                Return ResourceManager.GetString("DirectorySettingsChangedReloadingSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryUpperCaseText() As String
            Get
                Return ResourceManager.GetString("DirectoryUpperCaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryUserVoiceSettingsColonText() As String
            Get
                Return ResourceManager.GetString("DirectoryUserVoiceSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryValueNotFoundText() As String
            Get
                Return ResourceManager.GetString("DirectoryValueNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisabledText() As String
            Get
                Return ResourceManager.GetString("DisabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisabledWithBracketsText() As String
            Get
                Return ResourceManager.GetString("DisabledWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisconnectedText() As String
            Get
                Return ResourceManager.GetString("DisconnectedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisconnectingFromEventNotificationProviderText() As String
            Get
                Return ResourceManager.GetString("DisconnectingFromEventNotificationProviderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingMainWindowSplashText() As String
            Get
                Return ResourceManager.GetString("DisplayingMainWindowSplashText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheUserSummaryReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheUserSummaryReportErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayLocationText() As String
            Get
                Return ResourceManager.GetString("DisplayLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplaySettingsText() As String
            Get
                Return ResourceManager.GetString("DisplaySettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DocumentationMenuText() As String
            Get
                Return ResourceManager.GetString("DocumentationMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DontShowThisWarningAgainMenuText() As String
            Get
                Return ResourceManager.GetString("DontShowThisWarningAgainMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoubleQuoteText() As String
            Get
                Return ResourceManager.GetString("DoubleQuoteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedQuestionText() As String
            Get
                Return ResourceManager.GetString("DownloadedQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadedWebView2InstallerFileNeedsRunAsAdministratorText() As String
            Get
                Return ResourceManager.GetString("DownloadedWebView2InstallerFileNeedsRunAsAdministratorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadEverythingText() As String
            Get
                Return ResourceManager.GetString("DownloadEverythingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadFilesIntoThisDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("DownloadFilesIntoThisDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingAudioValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingAudioValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingAudioValueText() As String
            Get
                Return ResourceManager.GetString("DownloadingAudioValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingPercentageEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingPercentageEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadingValueEllipsisText() As String
            Get
                Return ResourceManager.GetString("DownloadingValueEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DownloadOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadTeamViewerClientText() As String
            Get
                Return ResourceManager.GetString("DownloadTeamViewerClientText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownloadText() As String
            Get
                Return ResourceManager.GetString("DownloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DownText() As String
            Get
                Return ResourceManager.GetString("DownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantImportedAttributeNamesToBeAddedAsSuffixToAnyExistingQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantImportedAttributeNamesToBeAddedAsSuffixToAnyExistingQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToContinuePromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToContinuePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToDeleteTheSelectedItemPromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToDeleteTheSelectedItemPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToHaveTheFolderCreatedForYouQuestion() As String
            Get
                Return ResourceManager.GetString("DoYouWantToHaveTheFolderCreatedForYouQuestion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToRunAppInDarkModePromptText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToRunAppInDarkModePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToSaveYourNewRecordingQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToSaveYourNewRecordingQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DoYouWantToStopUpdateQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToStopUpdateQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DtuCheckCompleteText() As String
            Get
                Return ResourceManager.GetString("DtuCheckCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DuplicatesText() As String
            Get
                Return ResourceManager.GetString("DuplicatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DurationText() As String
            Get
                Return ResourceManager.GetString("DurationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditColoursText() As String
            Get
                Return ResourceManager.GetString("EditColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditComputerText() As String
            Get
                Return ResourceManager.GetString("EditComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditConnectionsText() As String
            Get
                Return ResourceManager.GetString("EditConnectionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditEllipsisText() As String
            Get
                Return ResourceManager.GetString("EditEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditingText() As String
            Get
                Return ResourceManager.GetString("EditingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditModeText() As String
            Get
                Return ResourceManager.GetString("EditModeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditRangeTitleText() As String
            Get
                Return ResourceManager.GetString("EditRangeTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditReplacementsText() As String
            Get
                Return ResourceManager.GetString("EditReplacementsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditText() As String
            Get
                Return ResourceManager.GetString("EditText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditTextText() As String
            Get
                Return ResourceManager.GetString("EditTextText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditViewText() As String
            Get
                Return ResourceManager.GetString("EditViewText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGCMyFolderOrMyserverFilesDropfolderText() As String
            Get
                Return ResourceManager.GetString("EGCMyFolderOrMyserverFilesDropfolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EgFtpMyserverComNewsMp3OrFtpsMyserverComNewsMp3Text() As String
            Get
                Return ResourceManager.GetString("EgFtpMyserverComNewsMp3OrFtpsMyserverComNewsMp3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGHttpWwwMyserverComNewsMp3OrHttpsWwwMyserverCEllipsisText() As String
            Get
                Return ResourceManager.GetString("EGHttpWwwMyserverComNewsMp3OrHttpsWwwMyserverCEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGNewsMp3Text() As String
            Get
                Return ResourceManager.GetString("EGNewsMp3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EGWavMp3AacM4aMp4Text() As String
            Get
                Return ResourceManager.GetString("EGWavMp3AacM4aMp4Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EjectText() As String
            Get
                Return ResourceManager.GetString("EjectText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email1ColonValueText() As String
            Get
                Return ResourceManager.GetString("Email1ColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email2ValueColonText() As String
            Get
                Return ResourceManager.GetString("Email2ValueColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email3ColonValueText() As String
            Get
                Return ResourceManager.GetString("Email3ColonValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmptyText() As String
            Get
                Return ResourceManager.GetString("EmptyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnabledColonText() As String
            Get
                Return ResourceManager.GetString("EnabledColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnabledFeaturesColonText() As String
            Get
                Return ResourceManager.GetString("EnabledFeaturesColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnabledFeaturesText() As String
            Get
                Return ResourceManager.GetString("EnabledFeaturesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnabledText() As String
            Get
                Return ResourceManager.GetString("EnabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableMultipleProfilesText() As String
            Get
                Return ResourceManager.GetString("EnableMultipleProfilesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EncoderNotFoundText() As String
            Get
                Return ResourceManager.GetString("EncoderNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndColonText() As String
            Get
                Return ResourceManager.GetString("EndColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndIDColonText() As String
            Get
                Return ResourceManager.GetString("EndIDColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ending0Text() As String
            Get
                Return ResourceManager.GetString("Ending0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterNewFilenameText() As String
            Get
                Return ResourceManager.GetString("EnterNewFilenameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterPasswordColonText() As String
            Get
                Return ResourceManager.GetString("EnterPasswordColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterPasswordText() As String
            Get
                Return ResourceManager.GetString("EnterPasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterTextToSearchWatermarkText() As String
            Get
                Return ResourceManager.GetString("EnterTextToSearchWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterYourSearchQueryText() As String
            Get
                Return ResourceManager.GetString("EnterYourSearchQueryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EraColon0Text() As String
            Get
                Return ResourceManager.GetString("EraColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrCheckingUpdatesText() As String
            Get
                Return ResourceManager.GetString("ErrCheckingUpdatesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorColonText() As String
            Get
                Return ResourceManager.GetString("ErrorColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorConnectingToValueMessageText() As String
            Get
                Return ResourceManager.GetString("ErrorConnectingToValueMessageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDetectedWhileCheckingFilesColon0Text() As String
            Get
                Return ResourceManager.GetString("ErrorDetectedWhileCheckingFilesColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDetectedWhileCleaningUpAfterCheckingFilesColon0Text() As String
            Get
                Return ResourceManager.GetString("ErrorDetectedWhileCleaningUpAfterCheckingFilesColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorDownloadingLogFileValueErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorDownloadingLogFileValueErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorinfoExceptionPropertyCannotBeNullText() As String
            Get
                Return ResourceManager.GetString("ErrorinfoExceptionPropertyCannotBeNullText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorReadingFilenameColon0Text() As String
            Get
                Return ResourceManager.GetString("ErrorReadingFilenameColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorReadingFromMetadataFileColon0Text() As String
            Get
                Return ResourceManager.GetString("ErrorReadingFromMetadataFileColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorScanningDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("ErrorScanningDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorsText() As String
            Get
                Return ResourceManager.GetString("ErrorsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorText() As String
            Get
                Return ResourceManager.GetString("ErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorText2() As String
            Get
                Return ResourceManager.GetString("ErrorText2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ErrorWithBracketsText() As String
            Get
                Return ResourceManager.GetString("ErrorWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EstimatedDurationColonText() As String
            Get
                Return ResourceManager.GetString("EstimatedDurationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EvaluationDaysColonText() As String
            Get
                Return ResourceManager.GetString("EvaluationDaysColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EvaluationLicenseText() As String
            Get
                Return ResourceManager.GetString("EvaluationLicenseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EvaluationModeColonText() As String
            Get
                Return ResourceManager.GetString("EvaluationModeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EvaluationRestrictionsColonText() As String
            Get
                Return ResourceManager.GetString("EvaluationRestrictionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventLogColonText() As String
            Get
                Return ResourceManager.GetString("EventLogColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventText() As String
            Get
                Return ResourceManager.GetString("EventText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleColonText() As String
            Get
                Return ResourceManager.GetString("ExampleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleMp3FilePathText() As String
            Get
                Return ResourceManager.GetString("ExampleMp3FilePathText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExampleStreamUrl() As String
            Get
                Return ResourceManager.GetString("ExampleStreamUrl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExecutingRequestToSqlServerToBeNotifiedChangesTo01Text() As String
            Get
                Return ResourceManager.GetString("ExecutingRequestToSqlServerToBeNotifiedChangesTo01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitMenuText() As String
            Get
                Return ResourceManager.GetString("ExitMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitTaskbarMenuText() As String
            Get
                Return ResourceManager.GetString("ExitTaskbarMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExitText() As String
            Get
                Return ResourceManager.GetString("ExitText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpandCollapseText() As String
            Get
                Return ResourceManager.GetString("ExpandCollapseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpectingMultipartFormDataText() As String
            Get
                Return ResourceManager.GetString("ExpectingMultipartFormDataText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExperimentalUpperText() As String
            Get
                Return ResourceManager.GetString("ExperimentalUpperText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpiresColonText() As String
            Get
                Return ResourceManager.GetString("ExpiresColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpiresInLessThan0DaysText() As String
            Get
                Return ResourceManager.GetString("ExpiresInLessThan0DaysText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExplicitQuestionText() As String
            Get
                Return ResourceManager.GetString("ExplicitQuestionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportCSVText() As String
            Get
                Return ResourceManager.GetString("ExportCSVText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSearchResultsToFileText() As String
            Get
                Return ResourceManager.GetString("ExportSearchResultsToFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportSettingsText() As String
            Get
                Return ResourceManager.GetString("ExportSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportText() As String
            Get
                Return ResourceManager.GetString("ExportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportTheResultToACSVFileText() As String
            Get
                Return ResourceManager.GetString("ExportTheResultToACSVFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToAFileText() As String
            Get
                Return ResourceManager.GetString("ExportToAFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToFileText() As String
            Get
                Return ResourceManager.GetString("ExportToFileText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
