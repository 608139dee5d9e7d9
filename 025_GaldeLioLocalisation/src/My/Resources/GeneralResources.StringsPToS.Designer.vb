Namespace My.Resources

    Partial Public Class GeneralResources

        Public Shared ReadOnly Property ProxyAddressColonText() As String
            Get
                Return ResourceManager.GetString("ProxyAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublicText() As String
            Get
                Return ResourceManager.GetString("PublicText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PublishItemText() As String
            Get
                Return ResourceManager.GetString("PublishItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PulseText() As String
            Get
                Return ResourceManager.GetString("PulseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PurgeLogFilesAfterColonText() As String
            Get
                Return ResourceManager.GetString("PurgeLogFilesAfterColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QaeActiveItemsText() As String
            Get
                Return ResourceManager.GetString("QaeActiveItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property QuotaExceededText() As String
            Get
                Return ResourceManager.GetString("QuotaExceededText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RangeNameText() As String
            Get
                Return ResourceManager.GetString("RangeNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReachedValueOfValueResettingToZeroText() As String
            Get
                Return ResourceManager.GetString("ReachedValueOfValueResettingToZeroText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAdBreaksValueAndTimeText() As String
            Get
                Return ResourceManager.GetString("ReadingAdBreaksValueAndTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingAvailableItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingAvailableItemsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBackgroundcolorStringText() As String
            Get
                Return ResourceManager.GetString("ReadingBackgroundcolorStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingCartFromFileValueText() As String
            Get
                Return ResourceManager.GetString("ReadingCartFromFileValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingEntriesFromLogFileText() As String
            Get
                Return ResourceManager.GetString("ReadingEntriesFromLogFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingEvaluationLicenseFailedErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingEvaluationLicenseFailedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFileText() As String
            Get
                Return ResourceManager.GetString("ReadingFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingImageBorderThicknessStringText() As String
            Get
                Return ResourceManager.GetString("ReadingImageBorderThicknessStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingInformationFromLayoutFileText() As String
            Get
                Return ResourceManager.GetString("ReadingInformationFromLayoutFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLayoutFilesFrom0CheckFolderExistsThatHaveYouHaveEnoughFreeDiskSpaceText() As String
            Get
                Return ResourceManager.GetString("ReadingLayoutFilesFrom0CheckFolderExistsThatHaveYouHaveEnoughFreeDiskSpaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLayoutFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingLayoutFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLayoutInformationFromLayoutFileText() As String
            Get
                Return ResourceManager.GetString("ReadingLayoutInformationFromLayoutFileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListRecentEventsFromEncoderText() As String
            Get
                Return ResourceManager.GetString("ReadingListRecentEventsFromEncoderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMarginStringText() As String
            Get
                Return ResourceManager.GetString("ReadingMarginStringText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingMicChannelFaderPositionText() As String
            Get
                Return ResourceManager.GetString("ReadingMicChannelFaderPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFile0Text() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFile0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSettingsFromFilenameErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingSettingsFromFilenameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingValueText() As String
            Get
                Return ResourceManager.GetString("ReadingValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingVaultIdFrom0Text() As String
            Get
                Return ResourceManager.GetString("ReadingVaultIdFrom0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingVaultIdFromDefaultValuesText() As String
            Get
                Return ResourceManager.GetString("ReadingVaultIdFromDefaultValuesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingVaultIdFromMachineEnvironmentText() As String
            Get
                Return ResourceManager.GetString("ReadingVaultIdFromMachineEnvironmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingVaultIdFromUserEnvironmentText() As String
            Get
                Return ResourceManager.GetString("ReadingVaultIdFromUserEnvironmentText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadyFullStopText() As String
            Get
                Return ResourceManager.GetString("ReadyFullStopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadyText() As String
            Get
                Return ResourceManager.GetString("ReadyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReasonText() As String
            Get
                Return ResourceManager.GetString("ReasonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedResponse0Text() As String
            Get
                Return ResourceManager.GetString("ReceivedResponse0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedShutdownMessageText() As String
            Get
                Return ResourceManager.GetString("ReceivedShutdownMessageText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivedValidSiteLicenseColonText() As String
            Get
                Return ResourceManager.GetString("ReceivedValidSiteLicenseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReceivingFile0To1Text() As String
            Get
                Return ResourceManager.GetString("ReceivingFile0To1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecentHistoryTabCaptionText() As String
            Get
                Return ResourceManager.GetString("RecentHistoryTabCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecipientsAddressesText() As String
            Get
                Return ResourceManager.GetString("RecipientsAddressesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecommendationText() As String
            Get
                Return ResourceManager.GetString("RecommendationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecommendedText() As String
            Get
                Return ResourceManager.GetString("RecommendedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecommendedWithBracketsText() As String
            Get
                Return ResourceManager.GetString("RecommendedWithBracketsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Recorded0Text() As String
            Get
                Return ResourceManager.GetString("Recorded0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordedText() As String
            Get
                Return ResourceManager.GetString("RecordedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RecordText() As String
            Get
                Return ResourceManager.GetString("RecordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReferenceColonText() As String
            Get
                Return ResourceManager.GetString("ReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReferenceTimeColonText() As String
            Get
                Return ResourceManager.GetString("ReferenceTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshDisplayText() As String
            Get
                Return ResourceManager.GetString("RefreshDisplayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshListText() As String
            Get
                Return ResourceManager.GetString("RefreshListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshLogAlreadyUnderwayText() As String
            Get
                Return ResourceManager.GetString("RefreshLogAlreadyUnderwayText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshLogText() As String
            Get
                Return ResourceManager.GetString("RefreshLogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshText() As String
            Get
                Return ResourceManager.GetString("RefreshText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReleaseText() As String
            Get
                Return ResourceManager.GetString("ReleaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveCategoryText() As String
            Get
                Return ResourceManager.GetString("RemoveCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveTagTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveTagTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveText() As String
            Get
                Return ResourceManager.GetString("RemoveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisAliasFromTheListText() As String
            Get
                Return ResourceManager.GetString("RemoveThisAliasFromTheListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisAttributeText() As String
            Get
                Return ResourceManager.GetString("RemoveThisAttributeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisComputerFromListText() As String
            Get
                Return ResourceManager.GetString("RemoveThisComputerFromListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveThisItemText() As String
            Get
                Return ResourceManager.GetString("RemoveThisItemText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveValueText() As String
            Get
                Return ResourceManager.GetString("RemoveValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingDisusedCategoryAttributeAssignmentsText() As String
            Get
                Return ResourceManager.GetString("RemovingDisusedCategoryAttributeAssignmentsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameCategoryMenuText() As String
            Get
                Return ResourceManager.GetString("RenameCategoryMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameCurrentLayoutText() As String
            Get
                Return ResourceManager.GetString("RenameCurrentLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameText() As String
            Get
                Return ResourceManager.GetString("RenameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenewingThe0WithGaldeLioLicensingServerBecauseHasBeenRevokedContactGaldelioForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("RenewingThe0WithGaldeLioLicensingServerBecauseHasBeenRevokedContactGaldelioFo" & _
                        "rMoreInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenewingThe0WithGaldeLioLicensingServerBecauseHasExpiredPleaseContactGaldelioForMoreInfoText() As String
            Get
                Return ResourceManager.GetString("RenewingThe0WithGaldeLioLicensingServerBecauseHasExpiredPleaseContactGaldelioFo" & _
                        "rMoreInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenewingThe0WithGaldeLioLicensingServerCannotBeActivatedOnAnyFurtherComputersHasBeenRemovedText() As String
            Get
                Return ResourceManager.GetString("RenewingThe0WithGaldeLioLicensingServerCannotBeActivatedOnAnyFurtherComputersHasBee" & _
                        "nRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenewingThe0WithGaldeLioLicensingServerText() As String
            Get
                Return ResourceManager.GetString("RenewingThe0WithGaldeLioLicensingServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenewNowText() As String
            Get
                Return ResourceManager.GetString("RenewNowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacementWordsText() As String
            Get
                Return ResourceManager.GetString("ReplacementWordsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReplacesJustAudioThisItemPreservingTitlingOtherInformationText() As String
            Get
                Return ResourceManager.GetString("ReplacesJustAudioThisItemPreservingTitlingOtherInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportsMenuText() As String
            Get
                Return ResourceManager.GetString("ReportsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReportsText() As String
            Get
                Return ResourceManager.GetString("ReportsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestedText() As String
            Get
                Return ResourceManager.GetString("RequestedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingApplicationShutdown0EllipsisText() As String
            Get
                Return ResourceManager.GetString("RequestingApplicationShutdown0EllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingCheckDtuUsageEllipsisText() As String
            Get
                Return ResourceManager.GetString("RequestingCheckDtuUsageEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestingResToShutdownText() As String
            Get
                Return ResourceManager.GetString("RequestingResToShutdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestWebListenerForHTTPRequestsErrorText() As String
            Get
                Return ResourceManager.GetString("RequestWebListenerForHTTPRequestsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequireCredentialsText() As String
            Get
                Return ResourceManager.GetString("RequireCredentialsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequiresCredentials() As String
            Get
                Return ResourceManager.GetString("RequiresCredentials", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResconfigResultCodeColon0Text() As String
            Get
                Return ResourceManager.GetString("ResconfigResultCodeColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResearchOptionsColonText() As String
            Get
                Return ResourceManager.GetString("ResearchOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResearchText() As String
            Get
                Return ResourceManager.GetString("ResearchText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetText() As String
            Get
                Return ResourceManager.GetString("ResetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResettingCountdownDurationText() As String
            Get
                Return ResourceManager.GetString("ResettingCountdownDurationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResetToDefaultsText() As String
            Get
                Return ResourceManager.GetString("ResetToDefaultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartApplicationForChangesToServiceHostText() As String
            Get
                Return ResourceManager.GetString("RestartApplicationForChangesToServiceHostText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartingCounterText() As String
            Get
                Return ResourceManager.GetString("RestartingCounterText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreDeletedText() As String
            Get
                Return ResourceManager.GetString("RestoreDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreText() As String
            Get
                Return ResourceManager.GetString("RestoreText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestrictedOptionsRequiresLoginColonText() As String
            Get
                Return ResourceManager.GetString("RestrictedOptionsRequiresLoginColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultsColonText() As String
            Get
                Return ResourceManager.GetString("ResultsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultsText() As String
            Get
                Return ResourceManager.GetString("ResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResumeRecordingTooltip() As String
            Get
                Return ResourceManager.GetString("ResumeRecordingTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RetryAttemptVaueOfValueInValueText() As String
            Get
                Return ResourceManager.GetString("RetryAttemptVaueOfValueInValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RetryingConnectionEllipsisText() As String
            Get
                Return ResourceManager.GetString("RetryingConnectionEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RetryingConnectionToValueText() As String
            Get
                Return ResourceManager.GetString("RetryingConnectionToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokingCredentialsEllipsisText() As String
            Get
                Return ResourceManager.GetString("RevokingCredentialsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RowText() As String
            Get
                Return ResourceManager.GetString("RowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RssFeedUrlColonText() As String
            Get
                Return ResourceManager.GetString("RssFeedUrlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunAppAsNonAdminComputerMustBeConfiguredToAllowHTTPInfo1Text() As String
            Get
                Return ResourceManager.GetString("RunAppAsNonAdminComputerMustBeConfiguredToAllowHTTPInfo1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunAppAsNonAdminComputerMustBeConfiguredToAllowHTTPInfo2Text() As String
            Get
                Return ResourceManager.GetString("RunAppAsNonAdminComputerMustBeConfiguredToAllowHTTPInfo2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Running01Text() As String
            Get
                Return ResourceManager.GetString("Running01Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningAnalysisErrorText() As String
            Get
                Return ResourceManager.GetString("RunningAnalysisErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningResConfigurationToolToGenerateCertificatesOpenPortsEllipsisText() As String
            Get
                Return ResourceManager.GetString("RunningResConfigurationToolToGenerateCertificatesOpenPortsEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningText() As String
            Get
                Return ResourceManager.GetString("RunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningTunnelAppServiceToolToInstallServiceText() As String
            Get
                Return ResourceManager.GetString("RunningTunnelAppServiceToolToInstallServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveAsNewPresetText() As String
            Get
                Return ResourceManager.GetString("SaveAsNewPresetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveAsText() As String
            Get
                Return ResourceManager.GetString("SaveAsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCtrlSText() As String
            Get
                Return ResourceManager.GetString("SaveCtrlSText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCurrentGridAsNewPresetTooltip() As String
            Get
                Return ResourceManager.GetString("SaveCurrentGridAsNewPresetTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCurrentLayoutText() As String
            Get
                Return ResourceManager.GetString("SaveCurrentLayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavedText() As String
            Get
                Return ResourceManager.GetString("SavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveReportEllipsisText() As String
            Get
                Return ResourceManager.GetString("SaveReportEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveText() As String
            Get
                Return ResourceManager.GetString("SaveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveThisLayoutWithNewNameCreateCopyText() As String
            Get
                Return ResourceManager.GetString("SaveThisLayoutWithNewNameCreateCopyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingLayoutTo0Text() As String
            Get
                Return ResourceManager.GetString("SavingLayoutTo0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingSettingsToFilenameErrorText() As String
            Get
                Return ResourceManager.GetString("SavingSettingsToFilenameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningFileEllipsisText() As String
            Get
                Return ResourceManager.GetString("ScanningFileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScanningValueForAudioEllipsisText() As String
            Get
                Return ResourceManager.GetString("ScanningValueForAudioEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptColonText() As String
            Get
                Return ResourceManager.GetString("ScriptColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptNameColonText() As String
            Get
                Return ResourceManager.GetString("ScriptNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ScriptText() As String
            Get
                Return ResourceManager.GetString("ScriptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchColonText() As String
            Get
                Return ResourceManager.GetString("SearchColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingEllipsisText() As String
            Get
                Return ResourceManager.GetString("SearchingEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchingText() As String
            Get
                Return ResourceManager.GetString("SearchingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchLimitedToFirstItemsRefineSearchForBetterResultsText() As String
            Get
                Return ResourceManager.GetString("SearchLimitedToFirstItemsRefineSearchForBetterResultsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchQueryColonText() As String
            Get
                Return ResourceManager.GetString("SearchQueryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchText() As String
            Get
                Return ResourceManager.GetString("SearchText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SearchTooltip() As String
            Get
                Return ResourceManager.GetString("SearchTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondaryText() As String
            Get
                Return ResourceManager.GetString("SecondaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecondInitialText() As String
            Get
                Return ResourceManager.GetString("SecondInitialText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityText() As String
            Get
                Return ResourceManager.GetString("SecurityText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeSomeExampleItemsThatWouldBeIncludedInThisVirtualCategoryText() As String
            Get
                Return ResourceManager.GetString("SeeSomeExampleItemsThatWouldBeIncludedInThisVirtualCategoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeeTheElevenLabsDocumentationText() As String
            Get
                Return ResourceManager.GetString("SeeTheElevenLabsDocumentationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAFileToImportColonText() As String
            Get
                Return ResourceManager.GetString("SelectAFileToImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAllText() As String
            Get
                Return ResourceManager.GetString("SelectAllText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAnImageToImportColonText() As String
            Get
                Return ResourceManager.GetString("SelectAnImageToImportColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectAnItemFromListOnLeftText() As String
            Get
                Return ResourceManager.GetString("SelectAnItemFromListOnLeftText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedDatabaseColonText() As String
            Get
                Return ResourceManager.GetString("SelectedDatabaseColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedFileDoesNotExistText() As String
            Get
                Return ResourceManager.GetString("SelectedFileDoesNotExistText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectedLayoutContainsAnUnknownTileTypeColonText() As String
            Get
                Return ResourceManager.GetString("SelectedLayoutContainsAnUnknownTileTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFilenameText() As String
            Get
                Return ResourceManager.GetString("SelectFilenameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectFolderText() As String
            Get
                Return ResourceManager.GetString("SelectFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectHardwareLineText() As String
            Get
                Return ResourceManager.GetString("SelectHardwareLineText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectingProfileEllipsisText() As String
            Get
                Return ResourceManager.GetString("SelectingProfileEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectItemColonText() As String
            Get
                Return ResourceManager.GetString("SelectItemColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectItemFolderText() As String
            Get
                Return ResourceManager.GetString("SelectItemFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectSourceFileTooltip() As String
            Get
                Return ResourceManager.GetString("SelectSourceFileTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectSourceFolderText() As String
            Get
                Return ResourceManager.GetString("SelectSourceFolderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SelectTheFileToLoadText() As String
            Get
                Return ResourceManager.GetString("SelectTheFileToLoadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendHttpRequestText() As String
            Get
                Return ResourceManager.GetString("SendHttpRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendInAppNotificationOnlyForMobileAppsByGaldeLioText() As String
            Get
                Return ResourceManager.GetString("SendInAppNotificationOnlyForMobileAppsByGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingCloseToAnywhereTunnelProcessEllipsisText() As String
            Get
                Return ResourceManager.GetString("SendingCloseToAnywhereTunnelProcessEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingCloseToColon0Text() As String
            Get
                Return ResourceManager.GetString("SendingCloseToColon0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingMessageToNetwork0Text() As String
            Get
                Return ResourceManager.GetString("SendingMessageToNetwork0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingTheSocialPostErrorText() As String
            Get
                Return ResourceManager.GetString("SendingTheSocialPostErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendingToValueText() As String
            Get
                Return ResourceManager.GetString("SendingToValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentToBlueskyText() As String
            Get
                Return ResourceManager.GetString("SentToBlueskyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SentToFacebookText() As String
            Get
                Return ResourceManager.GetString("SentToFacebookText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SeparatorsColonText() As String
            Get
                Return ResourceManager.GetString("SeparatorsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SepText() As String
            Get
                Return ResourceManager.GetString("SepText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerDetailsHeaderText() As String
            Get
                Return ResourceManager.GetString("ServerDetailsHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerDetailsText() As String
            Get
                Return ResourceManager.GetString("ServerDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerNameAddressColonText() As String
            Get
                Return ResourceManager.GetString("ServerNameAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerRequiresAuthenticationColonText() As String
            Get
                Return ResourceManager.GetString("ServerRequiresAuthenticationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerTcpPortColonText() As String
            Get
                Return ResourceManager.GetString("ServerTcpPortColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServerUnavailableText() As String
            Get
                Return ResourceManager.GetString("ServerUnavailableText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceAlreadyRunningText() As String
            Get
                Return ResourceManager.GetString("ServiceAlreadyRunningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceAlreadyStoppedText() As String
            Get
                Return ResourceManager.GetString("ServiceAlreadyStoppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceHasStartedText() As String
            Get
                Return ResourceManager.GetString("ServiceHasStartedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceHasStoppedOrFailedToStartText() As String
            Get
                Return ResourceManager.GetString("ServiceHasStoppedOrFailedToStartText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceHasStoppedText() As String
            Get
                Return ResourceManager.GetString("ServiceHasStoppedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ServiceText() As String
            Get
                Return ResourceManager.GetString("ServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetCategoryColonText() As String
            Get
                Return ResourceManager.GetString("SetCategoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetText() As String
            Get
                Return ResourceManager.GetString("SetText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingMicChannelFaderPositionText() As String
            Get
                Return ResourceManager.GetString("SettingMicChannelFaderPositionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Settings_TMenuText() As String
            Get
                Return ResourceManager.GetString("Settings_TMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsColonText() As String
            Get
                Return ResourceManager.GetString("SettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsMenuText() As String
            Get
                Return ResourceManager.GetString("SettingsMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsText() As String
            Get
                Return ResourceManager.GetString("SettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SettingsUpdatedWaitingToReloadText() As String
            Get
                Return ResourceManager.GetString("SettingsUpdatedWaitingToReloadText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharedText() As String
            Get
                Return ResourceManager.GetString("SharedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShortDescriptionColonText() As String
            Get
                Return ResourceManager.GetString("ShortDescriptionColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowCollapsedAtStartupColonText() As String
            Get
                Return ResourceManager.GetString("ShowCollapsedAtStartupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowExpandedAtStartupColonText() As String
            Get
                Return ResourceManager.GetString("ShowExpandedAtStartupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPresentersColonText() As String
            Get
                Return ResourceManager.GetString("ShowPresentersColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowPreviousItemsText() As String
            Get
                Return ResourceManager.GetString("ShowPreviousItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsHidesPreviewInTopRightHandCornerWindowText() As String
            Get
                Return ResourceManager.GetString("ShowsHidesPreviewInTopRightHandCornerWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowsPreviewInTopRightHandCornerWindowFilledUsingItemsColoursText() As String
            Get
                Return ResourceManager.GetString("ShowsPreviewInTopRightHandCornerWindowFilledUsingItemsColoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowText() As String
            Get
                Return ResourceManager.GetString("ShowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTimingText() As String
            Get
                Return ResourceManager.GetString("ShowTimingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShowTitlingText() As String
            Get
                Return ResourceManager.GetString("ShowTitlingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShutdownCompleteText() As String
            Get
                Return ResourceManager.GetString("ShutdownCompleteText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShutdownText() As String
            Get
                Return ResourceManager.GetString("ShutdownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShutdownValueText() As String
            Get
                Return ResourceManager.GetString("ShutdownValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuttingDown0Text() As String
            Get
                Return ResourceManager.GetString("ShuttingDown0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuttingDownEllipsisText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuttingDownText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ShuttingDownValueText() As String
            Get
                Return ResourceManager.GetString("ShuttingDownValueText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SilentUpperText() As String
            Get
                Return ResourceManager.GetString("SilentUpperText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SimplePageViewerText() As String
            Get
                Return ResourceManager.GetString("SimplePageViewerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SingleItemsText() As String
            Get
                Return ResourceManager.GetString("SingleItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SiteLicenseNotFoundUsingInstalledLicense() As String
            Get
                Return ResourceManager.GetString("SiteLicenseNotFoundUsingInstalledLicense", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SiteLicenseServerAddressColonText() As String
            Get
                Return ResourceManager.GetString("SiteLicenseServerAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SizeText() As String
            Get
                Return ResourceManager.GetString("SizeText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
