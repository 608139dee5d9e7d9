Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class DirectoryStringResources

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Directory6.DirectoryStringResources", GetType(DirectoryStringResources).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property AccountInformationText() As String
            Get
                Return ResourceManager.GetString("AccountInformationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AccountIsDisabledText() As String
            Get
                Return ResourceManager.GetString("AccountIsDisabledText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AccountOptionsHeaderText() As String
            Get
                Return ResourceManager.GetString("AccountOptionsHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ADAccountNameFormatErrorText() As String
            Get
                Return ResourceManager.GetString("ADAccountNameFormatErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ADAccountNameRequiredErrorText() As String
            Get
                Return ResourceManager.GetString("ADAccountNameRequiredErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddAnotherHourTooltip() As String
            Get
                Return ResourceManager.GetString("AddAnotherHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AddingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("AddingCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdditionalLoginOptionsColonText() As String
            Get
                Return ResourceManager.GetString("AdditionalLoginOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AdditionalSecuritySettingsText() As String
            Get
                Return ResourceManager.GetString("AdditionalSecuritySettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AffectsHourColonText() As String
            Get
                Return ResourceManager.GetString("AffectsHourColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AfterLoginChangePasswordText() As String
            Get
                Return ResourceManager.GetString("AfterLoginChangePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllApplicationAreasText() As String
            Get
                Return ResourceManager.GetString("AllApplicationAreasText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllContactsInChevronsText() As String
            Get
                Return ResourceManager.GetString("AllContactsInChevronsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllEvents() As String
            Get
                Return ResourceManager.GetString("AllEvents", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllEventTypesText() As String
            Get
                Return ResourceManager.GetString("AllEventTypesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllLocationsText() As String
            Get
                Return ResourceManager.GetString("AllLocationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowBlankPasswordsText() As String
            Get
                Return ResourceManager.GetString("AllowBlankPasswordsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowContactChangePasswordText() As String
            Get
                Return ResourceManager.GetString("AllowContactChangePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowedStationsSlashHoursColonText() As String
            Get
                Return ResourceManager.GetString("AllowedStationsSlashHoursColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowLoginWithEmailText() As String
            Get
                Return ResourceManager.GetString("AllowLoginWithEmailText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllowUserToEditMediaInRangeText() As String
            Get
                Return ResourceManager.GetString("AllowUserToEditMediaInRangeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AllUsersText() As String
            Get
                Return ResourceManager.GetString("AllUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationAreaColonText() As String
            Get
                Return ResourceManager.GetString("ApplicationAreaColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationAreaDescNullErrorText() As String
            Get
                Return ResourceManager.GetString("ApplicationAreaDescNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationAreaIdBoundsErrorText() As String
            Get
                Return ResourceManager.GetString("ApplicationAreaIdBoundsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationText() As String
            Get
                Return ResourceManager.GetString("ApplicationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppLoadedEventText() As String
            Get
                Return ResourceManager.GetString("AppLoadedEventText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AppUsesDirectoryCreateUserPromptText() As String
            Get
                Return ResourceManager.GetString("AppUsesDirectoryCreateUserPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToDeleteThisTokenPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteThisTokenPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRemoveYourOTPText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveYourOTPText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AreYouSureYouWantToRevokeThisTokenPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRevokeThisTokenPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AssignedContactToOtherSecurityGroupPromptText() As String
            Get
                Return ResourceManager.GetString("AssignedContactToOtherSecurityGroupPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AttemptingStartSqlNotificationsErrorText() As String
            Get
                Return ResourceManager.GetString("AttemptingStartSqlNotificationsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoAddUsersToDirectoryText() As String
            Get
                Return ResourceManager.GetString("AutoAddUsersToDirectoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutomaticallyLoginText() As String
            Get
                Return ResourceManager.GetString("AutomaticallyLoginText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoRemoveEventHistoryItemsColonText() As String
            Get
                Return ResourceManager.GetString("AutoRemoveEventHistoryItemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property BlankPasswordsDisabledWarningText() As String
            Get
                Return ResourceManager.GetString("BlankPasswordsDisabledWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GaldeLioContactNotesText() As String
            Get
                Return ResourceManager.GetString("GaldeLioContactNotesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GaldeLioDirectoryEditPasswordText() As String
            Get
                Return ResourceManager.GetString("GaldeLioDirectoryEditPasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanAlwaysAccessAllStationsText() As String
            Get
                Return ResourceManager.GetString("CanAlwaysAccessAllStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanEditContactsText() As String
            Get
                Return ResourceManager.GetString("CanEditContactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanEditDirectorySettingsText() As String
            Get
                Return ResourceManager.GetString("CanEditDirectorySettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanEditUsersRemotelyText() As String
            Get
                Return ResourceManager.GetString("CanEditUsersRemotelyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanEditUsersText() As String
            Get
                Return ResourceManager.GetString("CanEditUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangeOTPForSystemAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotChangeOTPForSystemAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangePasswordAsAContactIsNotLoggedInText() As String
            Get
                Return ResourceManager.GetString("CannotChangePasswordAsAContactIsNotLoggedInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangePasswordIsLockedErrorText() As String
            Get
                Return ResourceManager.GetString("CannotChangePasswordIsLockedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangePasswordIsSystemAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotChangePasswordIsSystemAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangePasswordOfSystemAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotChangePasswordOfSystemAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotChangePasswordSystemAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotChangePasswordSystemAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteCategoryWithSubCategoriesErrorText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteCategoryWithSubCategoriesErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteDefaultSecurityGroupErrorText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteDefaultSecurityGroupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteRootCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteRootCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotDeleteSecurityGroupWithMembersErrorText() As String
            Get
                Return ResourceManager.GetString("CannotDeleteSecurityGroupWithMembersErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotLoginAccountDisabledErrorText() As String
            Get
                Return ResourceManager.GetString("CannotLoginAccountDisabledErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotLoginAccountExpiredErrorText() As String
            Get
                Return ResourceManager.GetString("CannotLoginAccountExpiredErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotLoginNoUsernameErrorText() As String
            Get
                Return ResourceManager.GetString("CannotLoginNoUsernameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotLoginSoftwareAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotLoginSoftwareAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotSaveContactSystemAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CannotSaveContactSystemAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CannotSaveNullContactErrorText() As String
            Get
                Return ResourceManager.GetString("CannotSaveNullContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CanViewUserHistoryText() As String
            Get
                Return ResourceManager.GetString("CanViewUserHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryCannotBeDeletedUsersAssignedErrorText() As String
            Get
                Return ResourceManager.GetString("CategoryCannotBeDeletedUsersAssignedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CategoryIsNullErrorText() As String
            Get
                Return ResourceManager.GetString("CategoryIsNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangedOTPInformationViaText() As String
            Get
                Return ResourceManager.GetString("ChangedOTPInformationViaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeMyPasswordText() As String
            Get
                Return ResourceManager.GetString("ChangeMyPasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangePasswordTooltip() As String
            Get
                Return ResourceManager.GetString("ChangePasswordTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeSecurityGroupTooltip() As String
            Get
                Return ResourceManager.GetString("ChangeSecurityGroupTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingPasswordErrorText() As String
            Get
                Return ResourceManager.GetString("ChangingPasswordErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangingYourPasswordErrorText() As String
            Get
                Return ResourceManager.GetString("ChangingYourPasswordErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearContactOTPErrorText() As String
            Get
                Return ResourceManager.GetString("ClearContactOTPErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearContactOTPPromptText() As String
            Get
                Return ResourceManager.GetString("ClearContactOTPPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearOTPTooltip() As String
            Get
                Return ResourceManager.GetString("ClearOTPTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPasswordPrompt1Text() As String
            Get
                Return ResourceManager.GetString("ClearPasswordPrompt1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPasswordPrompt2Text() As String
            Get
                Return ResourceManager.GetString("ClearPasswordPrompt2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPasswordPrompt3Text() As String
            Get
                Return ResourceManager.GetString("ClearPasswordPrompt3Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPasswordPrompt4Text() As String
            Get
                Return ResourceManager.GetString("ClearPasswordPrompt4Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClearPasswordTooltip() As String
            Get
                Return ResourceManager.GetString("ClearPasswordTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ClickToEditPermissionsText() As String
            Get
                Return ResourceManager.GetString("ClickToEditPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanyColonText() As String
            Get
                Return ResourceManager.GetString("CompanyColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanyOrStationNameColonText() As String
            Get
                Return ResourceManager.GetString("CompanyOrStationNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CompanyStationInfoHeaderText() As String
            Get
                Return ResourceManager.GetString("CompanyStationInfoHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ComputerNameIPAddressColonText() As String
            Get
                Return ResourceManager.GetString("ComputerNameIPAddressColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ComputerText() As String
            Get
                Return ResourceManager.GetString("ComputerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ConectLoginNameInUseErrorText() As String
            Get
                Return ResourceManager.GetString("ConectLoginNameInUseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactAlreadyDeletedText() As String
            Get
                Return ResourceManager.GetString("ContactAlreadyDeletedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCanOnlyLoginUntilText() As String
            Get
                Return ResourceManager.GetString("ContactCanOnlyLoginUntilText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCouldNotBeSavedErrorText() As String
            Get
                Return ResourceManager.GetString("ContactCouldNotBeSavedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCouldNotBeSavedWithMessageErrorText() As String
            Get
                Return ResourceManager.GetString("ContactCouldNotBeSavedWithMessageErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactCreatedOnColonText() As String
            Get
                Return ResourceManager.GetString("ContactCreatedOnColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactDetailsText() As String
            Get
                Return ResourceManager.GetString("ContactDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactEmailInUseErrorText() As String
            Get
                Return ResourceManager.GetString("ContactEmailInUseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactIsLinkedToBRAccountText() As String
            Get
                Return ResourceManager.GetString("ContactIsLinkedToBRAccountText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactIsNotDeletedErrorText() As String
            Get
                Return ResourceManager.GetString("ContactIsNotDeletedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactIsNotYetSavedErrorText() As String
            Get
                Return ResourceManager.GetString("ContactIsNotYetSavedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactIsNullErrorText() As String
            Get
                Return ResourceManager.GetString("ContactIsNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactLastLoggedInText() As String
            Get
                Return ResourceManager.GetString("ContactLastLoggedInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactMustBeSavedErrorText() As String
            Get
                Return ResourceManager.GetString("ContactMustBeSavedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactNoCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("ContactNoCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("ContactNotFoundErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactNotFoundInDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ContactNotFoundInDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactReferenceInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("ContactReferenceInvalidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactReferenceMissingErrorText() As String
            Get
                Return ResourceManager.GetString("ContactReferenceMissingErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactRestoredWarningText() As String
            Get
                Return ResourceManager.GetString("ContactRestoredWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Contacts() As String
            Get
                Return ResourceManager.GetString("Contacts", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactsAndUsersText() As String
            Get
                Return ResourceManager.GetString("ContactsAndUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactSavePromptText() As String
            Get
                Return ResourceManager.GetString("ContactSavePromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactTooltip() As String
            Get
                Return ResourceManager.GetString("ContactTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ContactUserHeaderText() As String
            Get
                Return ResourceManager.GetString("ContactUserHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyContactToClipboardTooltip() As String
            Get
                Return ResourceManager.GetString("CopyContactToClipboardTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotConnectToADErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotConnectToADErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotCreateSoftwareAccountErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotCreateSoftwareAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CouldNotLockDBSchemaErrorText() As String
            Get
                Return ResourceManager.GetString("CouldNotLockDBSchemaErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CountColonSpaceText() As String
            Get
                Return ResourceManager.GetString("CountColonSpaceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewCategoryTooltip() As String
            Get
                Return ResourceManager.GetString("CreateNewCategoryTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewSecurityTokenText() As String
            Get
                Return ResourceManager.GetString("CreateNewSecurityTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateNewUserTokenText() As String
            Get
                Return ResourceManager.GetString("CreateNewUserTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateSecurityGroupTooltip() As String
            Get
                Return ResourceManager.GetString("CreateSecurityGroupTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingATransactionToSaveTheDatabaseSettingsErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingATransactionToSaveTheDatabaseSettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingBRContactErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingBRContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingDefaultContactsCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingDefaultContactsCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingGuestUserErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingGuestUserErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingNewContactErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingNewContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreatingTheNewCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingTheNewCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DatabaseDescriptionCouldNotSaveErrorText() As String
            Get
                Return ResourceManager.GetString("DatabaseDescriptionCouldNotSaveErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Date1Text() As String
            Get
                Return ResourceManager.GetString("Date1Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Date2Text() As String
            Get
                Return ResourceManager.GetString("Date2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateAmpersandTimeColonText() As String
            Get
                Return ResourceManager.GetString("DateAmpersandTimeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateSlashTime2Text() As String
            Get
                Return ResourceManager.GetString("DateSlashTime2Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DateSlashTimeText() As String
            Get
                Return ResourceManager.GetString("DateSlashTimeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeInfoText2() As String
            Get
                Return ResourceManager.GetString("DaycodeInfoText2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeInstantEvalErrorText() As String
            Get
                Return ResourceManager.GetString("DaycodeInstantEvalErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("DaycodeInvalidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeLoginInfoText() As String
            Get
                Return ResourceManager.GetString("DaycodeLoginInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeNoLoginNoPSquidErrorText() As String
            Get
                Return ResourceManager.GetString("DaycodeNoLoginNoPSquidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaycodeNoLoginUnlicensedErrorText() As String
            Get
                Return ResourceManager.GetString("DaycodeNoLoginUnlicensedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteCategoryPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteCategoryPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteContactPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteContactPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteContactTooltip() As String
            Get
                Return ResourceManager.GetString("DeleteContactTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedByText() As String
            Get
                Return ResourceManager.GetString("DeletedByText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSecurityGroupPromptText() As String
            Get
                Return ResourceManager.GetString("DeleteSecurityGroupPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSecurityTokenFailedText() As String
            Get
                Return ResourceManager.GetString("DeleteSecurityTokenFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteSelectedSecurityTokenText() As String
            Get
                Return ResourceManager.GetString("DeleteSelectedSecurityTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeleteUserSecurityTokenErrorText() As String
            Get
                Return ResourceManager.GetString("DeleteUserSecurityTokenErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingContactErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingNewSecurityTokenErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingNewSecurityTokenErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingTheContactErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingTheContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DeletingThisContactErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingThisContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DetailsHeaderText() As String
            Get
                Return ResourceManager.GetString("DetailsHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryContactColonText() As String
            Get
                Return ResourceManager.GetString("DirectoryContactColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaeNotFoundText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaeNotFoundText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DirectoryDatabaseLocationColonText() As String
            Get
                Return ResourceManager.GetString("DirectoryDatabaseLocationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisableOTPText() As String
            Get
                Return ResourceManager.GetString("DisableOTPText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DomainUsernameHintText() As String
            Get
                Return ResourceManager.GetString("DomainUsernameHintText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditableScheduledLogHoursText() As String
            Get
                Return ResourceManager.GetString("EditableScheduledLogHoursText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditAllowedHourTooltip() As String
            Get
                Return ResourceManager.GetString("EditAllowedHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditDatabaseConnectionSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("EditDatabaseConnectionSettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EditVoiceSettingsTooltip() As String
            Get
                Return ResourceManager.GetString("EditVoiceSettingsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email1ColonText() As String
            Get
                Return ResourceManager.GetString("Email1ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email2ColonText() As String
            Get
                Return ResourceManager.GetString("Email2ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Email3ColonText() As String
            Get
                Return ResourceManager.GetString("Email3ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EmailAddressText() As String
            Get
                Return ResourceManager.GetString("EmailAddressText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableLDAPColonText() As String
            Get
                Return ResourceManager.GetString("EnableLDAPColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableOTPMFAColonText() As String
            Get
                Return ResourceManager.GetString("EnableOTPMFAColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnablingSqlNotificationsErrorText() As String
            Get
                Return ResourceManager.GetString("EnablingSqlNotificationsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EndDateColonText() As String
            Get
                Return ResourceManager.GetString("EndDateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterCompanyNameText() As String
            Get
                Return ResourceManager.GetString("EnterCompanyNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterCurrentAndNewPasswordColonText() As String
            Get
                Return ResourceManager.GetString("EnterCurrentAndNewPasswordColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterMixcloudAccountInfoText() As String
            Get
                Return ResourceManager.GetString("EnterMixcloudAccountInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnterOTPText() As String
            Get
                Return ResourceManager.GetString("EnterOTPText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventColonText() As String
            Get
                Return ResourceManager.GetString("EventColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventEnumTypeNotEnumErrorText() As String
            Get
                Return ResourceManager.GetString("EventEnumTypeNotEnumErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventHistoryOptionsColonText() As String
            Get
                Return ResourceManager.GetString("EventHistoryOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventTypeColonText() As String
            Get
                Return ResourceManager.GetString("EventTypeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EventTypeEnumNoMembersErrorText() As String
            Get
                Return ResourceManager.GetString("EventTypeEnumNoMembersErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExpiryDateHeaderText() As String
            Get
                Return ResourceManager.GetString("ExpiryDateHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportAsVCardMenuText() As String
            Get
                Return ResourceManager.GetString("ExportAsVCardMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingTheContactErrorText() As String
            Get
                Return ResourceManager.GetString("ExportingTheContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportingTheResultsToText() As String
            Get
                Return ResourceManager.GetString("ExportingTheResultsToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExportToVCardDialogText() As String
            Get
                Return ResourceManager.GetString("ExportToVCardDialogText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToCreateDatabaseTransactionWriteSecurityGroupPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToCreateDatabaseTransactionWriteSecurityGroupPermissionsErrorText" &
                        "", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToDeleteCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetContactNameErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToGetContactNameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToGetContactsByLoginNameErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToGetContactsByLoginNameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadContactPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadContactPermissionsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadSecurityGroupErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadSecurityGroupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadSecurityGroupPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadSecurityGroupPermissionsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToReadSqlServerVersionErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToReadSqlServerVersionErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedToWriteSecurityGroupPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("FailedToWriteSecurityGroupPermissionsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FaxColonText() As String
            Get
                Return ResourceManager.GetString("FaxColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterContactsTooltip() As String
            Get
                Return ResourceManager.GetString("FilterContactsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FilterParametersHtmlText() As String
            Get
                Return ResourceManager.GetString("FilterParametersHtmlText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FindingDatabaseScriptErrorText() As String
            Get
                Return ResourceManager.GetString("FindingDatabaseScriptErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FullNameColonText() As String
            Get
                Return ResourceManager.GetString("FullNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralContactsText() As String
            Get
                Return ResourceManager.GetString("GeneralContactsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GettingSqlConnectionToCreateContactErrorText() As String
            Get
                Return ResourceManager.GetString("GettingSqlConnectionToCreateContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GroupDescriptionHeaderText() As String
            Get
                Return ResourceManager.GetString("GroupDescriptionHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HelpAboutPINCodesMFATooltip() As String
            Get
                Return ResourceManager.GetString("HelpAboutPINCodesMFATooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HistoryHeaderText() As String
            Get
                Return ResourceManager.GetString("HistoryHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HistoryText() As String
            Get
                Return ResourceManager.GetString("HistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HousekeepingEventInfoText() As String
            Get
                Return ResourceManager.GetString("HousekeepingEventInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncludeDeletedItemsText() As String
            Get
                Return ResourceManager.GetString("IncludeDeletedItemsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IncorrectPasswordErrorText() As String
            Get
                Return ResourceManager.GetString("IncorrectPasswordErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InitialisingContactWindowErrorText() As String
            Get
                Return ResourceManager.GetString("InitialisingContactWindowErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IssueDateHeaderText() As String
            Get
                Return ResourceManager.GetString("IssueDateHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IssuedByFailedText() As String
            Get
                Return ResourceManager.GetString("IssuedByFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IssuedByLoginNameText() As String
            Get
                Return ResourceManager.GetString("IssuedByLoginNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IssueSecurityTokenFailedText() As String
            Get
                Return ResourceManager.GetString("IssueSecurityTokenFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IssuingNewSecurityTokenErrorText() As String
            Get
                Return ResourceManager.GetString("IssuingNewSecurityTokenErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ItemReferenceColonText() As String
            Get
                Return ResourceManager.GetString("ItemReferenceColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JobTitleColonText() As String
            Get
                Return ResourceManager.GetString("JobTitleColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPDNExampleText() As String
            Get
                Return ResourceManager.GetString("LDAPDNExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPExampleText() As String
            Get
                Return ResourceManager.GetString("LDAPExampleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPRequiresRootDNText() As String
            Get
                Return ResourceManager.GetString("LDAPRequiresRootDNText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPRequiresServerText() As String
            Get
                Return ResourceManager.GetString("LDAPRequiresServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPRootDNColonText() As String
            Get
                Return ResourceManager.GetString("LDAPRootDNColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPUIDCNColonText() As String
            Get
                Return ResourceManager.GetString("LDAPUIDCNColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPUsernameFormatErrorText() As String
            Get
                Return ResourceManager.GetString("LDAPUsernameFormatErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LDAPUsernameWatermarkText() As String
            Get
                Return ResourceManager.GetString("LDAPUsernameWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseInformationTooltip() As String
            Get
                Return ResourceManager.GetString("LicenseInformationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LicenseNameColonText() As String
            Get
                Return ResourceManager.GetString("LicenseNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LinkToActiveDirectoryColonText() As String
            Get
                Return ResourceManager.GetString("LinkToActiveDirectoryColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalPasswordColonText() As String
            Get
                Return ResourceManager.GetString("LocalPasswordColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalPasswordInfoText() As String
            Get
                Return ResourceManager.GetString("LocalPasswordInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocalPasswordTooltip() As String
            Get
                Return ResourceManager.GetString("LocalPasswordTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LocationHeaderText() As String
            Get
                Return ResourceManager.GetString("LocationHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoggingInSecurityOptionsText() As String
            Get
                Return ResourceManager.GetString("LoggingInSecurityOptionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginColonWithLoginNameText() As String
            Get
                Return ResourceManager.GetString("LoginColonWithLoginNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginEventInfoText() As String
            Get
                Return ResourceManager.GetString("LoginEventInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginFailedColonText() As String
            Get
                Return ResourceManager.GetString("LoginFailedColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginFailedEventInfoText() As String
            Get
                Return ResourceManager.GetString("LoginFailedEventInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginNameColonText() As String
            Get
                Return ResourceManager.GetString("LoginNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginNameText() As String
            Get
                Return ResourceManager.GetString("LoginNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginNotValidForADDomainErrorText() As String
            Get
                Return ResourceManager.GetString("LoginNotValidForADDomainErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginRequiresOpenDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("LoginRequiresOpenDirectoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginUsernameColonText() As String
            Get
                Return ResourceManager.GetString("LoginUsernameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginWindowHintText() As String
            Get
                Return ResourceManager.GetString("LoginWindowHintText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoginWindowTitleText() As String
            Get
                Return ResourceManager.GetString("LoginWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LogoutEventInfoText() As String
            Get
                Return ResourceManager.GetString("LogoutEventInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageMyAccountSecurityText() As String
            Get
                Return ResourceManager.GetString("ManageMyAccountSecurityText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageMyLoginDetailsText() As String
            Get
                Return ResourceManager.GetString("ManageMyLoginDetailsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageOtpSettingsText() As String
            Get
                Return ResourceManager.GetString("ManageOtpSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageOtpWindowTitleText() As String
            Get
                Return ResourceManager.GetString("ManageOtpWindowTitleText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManageSecurityTokensColonCaptionText() As String
            Get
                Return ResourceManager.GetString("ManageSecurityTokensColonCaptionText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MarkingContactDeletedErrorText() As String
            Get
                Return ResourceManager.GetString("MarkingContactDeletedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MembersHeaderText() As String
            Get
                Return ResourceManager.GetString("MembersHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixcloudAccountColonText() As String
            Get
                Return ResourceManager.GetString("MixcloudAccountColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MobileColonText() As String
            Get
                Return ResourceManager.GetString("MobileColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MoveCategoryPromptText() As String
            Get
                Return ResourceManager.GetString("MoveCategoryPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MultipleErrorRegisterAppEventsErrorText() As String
            Get
                Return ResourceManager.GetString("MultipleErrorRegisterAppEventsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustAssignSecurityGroupErrorText() As String
            Get
                Return ResourceManager.GetString("MustAssignSecurityGroupErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustChangePasswordOnNextLogInText() As String
            Get
                Return ResourceManager.GetString("MustChangePasswordOnNextLogInText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustChangePasswordText() As String
            Get
                Return ResourceManager.GetString("MustChangePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterMixcloudAccountNameWarningText() As String
            Get
                Return ResourceManager.GetString("MustEnterMixcloudAccountNameWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustEnterStreamForContactWarningText() As String
            Get
                Return ResourceManager.GetString("MustEnterStreamForContactWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadAIVoiceLinkSettingsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadAIVoiceLinkSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadPlayoutPersonalPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("MyriadPlayoutPersonalPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadSlashSecuritySettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadSlashSecuritySettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NeedToManuallyRemoveAccountFromAuthenticatorAppText() As String
            Get
                Return ResourceManager.GetString("NeedToManuallyRemoveAccountFromAuthenticatorAppText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCategoryCannotBeNullErrorText() As String
            Get
                Return ResourceManager.GetString("NewCategoryCannotBeNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewCategoryPromptText() As String
            Get
                Return ResourceManager.GetString("NewCategoryPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewConnectionCouldNotBeCreatedErrorText() As String
            Get
                Return ResourceManager.GetString("NewConnectionCouldNotBeCreatedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewContactTooltip() As String
            Get
                Return ResourceManager.GetString("NewContactTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewSecurityGroupText() As String
            Get
                Return ResourceManager.GetString("NewSecurityGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NewUsersWillBeAssignedText() As String
            Get
                Return ResourceManager.GetString("NewUsersWillBeAssignedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDeleteContactPermissionsText() As String
            Get
                Return ResourceManager.GetString("NoDeleteContactPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoDeleteContactPermissionsWarningText() As String
            Get
                Return ResourceManager.GetString("NoDeleteContactPermissionsWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoLoginNameSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("NoLoginNameSuppliedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoParamsErrorText() As String
            Get
                Return ResourceManager.GetString("NoParamsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPasswordErrorText() As String
            Get
                Return ResourceManager.GetString("NoPasswordErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoPermissionToChangePasswordText() As String
            Get
                Return ResourceManager.GetString("NoPermissionToChangePasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoRestoreContactPermissionsText() As String
            Get
                Return ResourceManager.GetString("NoRestoreContactPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NormalEventsText() As String
            Get
                Return ResourceManager.GetString("NormalEventsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoSecurityGroupsSuppliedErrorText() As String
            Get
                Return ResourceManager.GetString("NoSecurityGroupsSuppliedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotesAboutContactColonText() As String
            Get
                Return ResourceManager.GetString("NotesAboutContactColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NoUsersText() As String
            Get
                Return ResourceManager.GetString("NoUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneTimePINInfoRemovedText() As String
            Get
                Return ResourceManager.GetString("OneTimePINInfoRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneTimePinIsNeededErrorText() As String
            Get
                Return ResourceManager.GetString("OneTimePinIsNeededErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OneTimePinOptionsColonText() As String
            Get
                Return ResourceManager.GetString("OneTimePinOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyShowUsersText() As String
            Get
                Return ResourceManager.GetString("OnlyShowUsersText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OnlyWhenEditingContactsInPlayoutText() As String
            Get
                Return ResourceManager.GetString("OnlyWhenEditingContactsInPlayoutText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpeningDatabaseForStatsErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningDatabaseForStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenMixcloudPageTooltip() As String
            Get
                Return ResourceManager.GetString("OpenMixcloudPageTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OpenStreamLocationTooltip() As String
            Get
                Return ResourceManager.GetString("OpenStreamLocationTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtpAlreadyConfiguredText() As String
            Get
                Return ResourceManager.GetString("OtpAlreadyConfiguredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OTPHasBeenRemovedText() As String
            Get
                Return ResourceManager.GetString("OTPHasBeenRemovedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PromptMenuText() As String
            Get
                Return ResourceManager.GetString("PromptMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OTPIsRequiredText() As String
            Get
                Return ResourceManager.GetString("OTPIsRequiredText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OTPRequiresCompanyNameText() As String
            Get
                Return ResourceManager.GetString("OTPRequiresCompanyNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtpSetupStep1DownloadAppText() As String
            Get
                Return ResourceManager.GetString("OtpSetupStep1DownloadAppText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtpSetupStep2UseAppText() As String
            Get
                Return ResourceManager.GetString("OtpSetupStep2UseAppText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OtpSetupStep3ConfirmCodeText() As String
            Get
                Return ResourceManager.GetString("OtpSetupStep3ConfirmCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordCannotBeEmptyErrorText() As String
            Get
                Return ResourceManager.GetString("PasswordCannotBeEmptyErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordChangeRequestFailedErrorText() As String
            Get
                Return ResourceManager.GetString("PasswordChangeRequestFailedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordConfirmationDoNotMatchErrorText() As String
            Get
                Return ResourceManager.GetString("PasswordConfirmationDoNotMatchErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordEmptyErrorText() As String
            Get
                Return ResourceManager.GetString("PasswordEmptyErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PasswordOptionsColonText() As String
            Get
                Return ResourceManager.GetString("PasswordOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermissionsMustBeNonNullErrorText() As String
            Get
                Return ResourceManager.GetString("PermissionsMustBeNonNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermissionsNullErrorText() As String
            Get
                Return ResourceManager.GetString("PermissionsNullErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PermissionsText() As String
            Get
                Return ResourceManager.GetString("PermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PersonalMediaRangeColonText() As String
            Get
                Return ResourceManager.GetString("PersonalMediaRangeColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PersonalRangeBoundsErrorText() As String
            Get
                Return ResourceManager.GetString("PersonalRangeBoundsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PleaseEnterPasswordConfirmationColonText() As String
            Get
                Return ResourceManager.GetString("PleaseEnterPasswordConfirmationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PleaseEnterPINCodeText() As String
            Get
                Return ResourceManager.GetString("PleaseEnterPINCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrimaryEmailColonText() As String
            Get
                Return ResourceManager.GetString("PrimaryEmailColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrimaryEmailNotUniqueInfoText() As String
            Get
                Return ResourceManager.GetString("PrimaryEmailNotUniqueInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintContactTooltip() As String
            Get
                Return ResourceManager.GetString("PrintContactTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductNotSuppliedUsernameErrorText() As String
            Get
                Return ResourceManager.GetString("ProductNotSuppliedUsernameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductNotSuppliedValidInfoErrorText() As String
            Get
                Return ResourceManager.GetString("ProductNotSuppliedValidInfoErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductNotSuupliedRegistrationErrorText() As String
            Get
                Return ResourceManager.GetString("ProductNotSuupliedRegistrationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductRefusedLoginErrorText() As String
            Get
                Return ResourceManager.GetString("ProductRefusedLoginErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ProductRefusedLogoutErrorText() As String
            Get
                Return ResourceManager.GetString("ProductRefusedLogoutErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PSquidColonText() As String
            Get
                Return ResourceManager.GetString("PSquidColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PSquidLicenseNameInfoText() As String
            Get
                Return ResourceManager.GetString("PSquidLicenseNameInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicCategoryStatsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicCategoryStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicContactStatsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicContactStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicEventStatsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicEventStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicExtendedContactStatsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicExtendedContactStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingBasicSecurityGroupStatsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicSecurityGroupStatsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsLoginNameFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsLoginNameFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactsStreamUrlErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactsStreamUrlErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingContactTokenFromDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingContactTokenFromDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingDirectorySettingsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingDirectorySettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingLastModifiedErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingLastModifiedErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingListOfUserSecurityTokensErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingListOfUserSecurityTokensErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingNumberUsersErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingNumberUsersErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingSecurityGroupPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingSecurityGroupPermissionsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheUsersInformationErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheUsersInformationErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingTheUserSOTPInfoErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheUserSOTPInfoErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingUserEventsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingUserEventsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingUserSecurityTokenErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingUserSecurityTokenErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReferenceWithColonAndReferenceText() As String
            Get
                Return ResourceManager.GetString("ReferenceWithColonAndReferenceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshContactsTooltip() As String
            Get
                Return ResourceManager.GetString("RefreshContactsTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RefreshListText() As String
            Get
                Return ResourceManager.GetString("RefreshListText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveAllowedHourTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveAllowedHourTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveOtpInfoText() As String
            Get
                Return ResourceManager.GetString("RemoveOtpInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemoveTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOldLogEntriesErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingOldLogEntriesErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RemovingOneTimePINInfoErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingOneTimePINInfoErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameCategoryPromptText() As String
            Get
                Return ResourceManager.GetString("RenameCategoryPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenameSecurityGroupTooltip() As String
            Get
                Return ResourceManager.GetString("RenameSecurityGroupTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RenamingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("RenamingCategoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequestOTPDesktopText() As String
            Get
                Return ResourceManager.GetString("RequestOTPDesktopText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RequireOTPAnywhereText() As String
            Get
                Return ResourceManager.GetString("RequireOTPAnywhereText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResponseFromLDAPServerText() As String
            Get
                Return ResourceManager.GetString("ResponseFromLDAPServerText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreContactPromptText() As String
            Get
                Return ResourceManager.GetString("RestoreContactPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoreContactTooltipDescription() As String
            Get
                Return ResourceManager.GetString("RestoreContactTooltipDescription", resourceCulture)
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

        Public Shared ReadOnly Property RestoringContactWithContactInfoErrorText() As String
            Get
                Return ResourceManager.GetString("RestoringContactWithContactInfoErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestoringTheDeletedContactErrorText() As String
            Get
                Return ResourceManager.GetString("RestoringTheDeletedContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestrictStationAccessRequiresStationWarningText() As String
            Get
                Return ResourceManager.GetString("RestrictStationAccessRequiresStationWarningText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ResultText() As String
            Get
                Return ResourceManager.GetString("ResultText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokedSecurityTokenText() As String
            Get
                Return ResourceManager.GetString("RevokedSecurityTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokeSecurityTokenFailedText() As String
            Get
                Return ResourceManager.GetString("RevokeSecurityTokenFailedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RevokeSecurityTokenIssuedByText() As String
            Get
                Return ResourceManager.GetString("RevokeSecurityTokenIssuedByText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunningHouseKeepingErrorText() As String
            Get
                Return ResourceManager.GetString("RunningHouseKeepingErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveContactPromptText() As String
            Get
                Return ResourceManager.GetString("SaveContactPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveContactTooltip() As String
            Get
                Return ResourceManager.GetString("SaveContactTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveText() As String
            Get
                Return ResourceManager.GetString("SaveText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SavingDirectorySettingsErrorText() As String
            Get
                Return ResourceManager.GetString("SavingDirectorySettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityDatabaseLocationText() As String
            Get
                Return ResourceManager.GetString("SecurityDatabaseLocationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupColonText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupNameColonText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupNameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupReferenceMustBeGreaterThanZeroErrorText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupReferenceMustBeGreaterThanZeroErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupsHeaderText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupsHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SecurityGroupText_Duplicate_1_() As String
            Get
                Return ResourceManager.GetString("SecurityGroupText_Duplicate[1]", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTheAdministratorPasswordText() As String
            Get
                Return ResourceManager.GetString("SetTheAdministratorPasswordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftwareLoginEventInfoText() As String
            Get
                Return ResourceManager.GetString("SoftwareLoginEventInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SoftwareNameCannotBeEmptyErrorText() As String
            Get
                Return ResourceManager.GetString("SoftwareNameCannotBeEmptyErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SqlServerConnectionTestedOKText() As String
            Get
                Return ResourceManager.GetString("SqlServerConnectionTestedOKText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartDateColonText() As String
            Get
                Return ResourceManager.GetString("StartDateColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationColonText() As String
            Get
                Return ResourceManager.GetString("StationColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StationText() As String
            Get
                Return ResourceManager.GetString("StationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StoreReplicationInfoText() As String
            Get
                Return ResourceManager.GetString("StoreReplicationInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StoringPasswordErrorText() As String
            Get
                Return ResourceManager.GetString("StoringPasswordErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamUrlColonText() As String
            Get
                Return ResourceManager.GetString("StreamUrlColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamUrlMustBeHttpOrHttpsText() As String
            Get
                Return ResourceManager.GetString("StreamUrlMustBeHttpOrHttpsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StreamUrlMustStartWithErrorText() As String
            Get
                Return ResourceManager.GetString("StreamUrlMustStartWithErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SuccessSlashFailColonText() As String
            Get
                Return ResourceManager.GetString("SuccessSlashFailColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SuccessText() As String
            Get
                Return ResourceManager.GetString("SuccessText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SynchronisingWithOtherSystemsColonText() As String
            Get
                Return ResourceManager.GetString("SynchronisingWithOtherSystemsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SystemAccountCannotLoginAsSystemErrorText() As String
            Get
                Return ResourceManager.GetString("SystemAccountCannotLoginAsSystemErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SystemEventsText() As String
            Get
                Return ResourceManager.GetString("SystemEventsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SystemSettingsMayRequireYouToReSetupOTPText() As String
            Get
                Return ResourceManager.GetString("SystemSettingsMayRequireYouToReSetupOTPText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Telephone2ColonText() As String
            Get
                Return ResourceManager.GetString("Telephone2ColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TelephoneColonText() As String
            Get
                Return ResourceManager.GetString("TelephoneColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TestSqlConnectionTooltip() As String
            Get
                Return ResourceManager.GetString("TestSqlConnectionTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThatIsNotAValidPINCodeText() As String
            Get
                Return ResourceManager.GetString("ThatIsNotAValidPINCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TheItemsListWasExportedToText() As String
            Get
                Return ResourceManager.GetString("TheItemsListWasExportedToText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisAppCannotBeUsedWithDirectoryContactGaldeLioText() As String
            Get
                Return ResourceManager.GetString("ThisAppCannotBeUsedWithDirectoryContactGaldeLioText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisIsYourNewSecurityTokenText() As String
            Get
                Return ResourceManager.GetString("ThisIsYourNewSecurityTokenText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ThisWillOnlyShowEventsInfoText() As String
            Get
                Return ResourceManager.GetString("ThisWillOnlyShowEventsInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToColonText() As String
            Get
                Return ResourceManager.GetString("ToColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TodayCommaWithFormatText() As String
            Get
                Return ResourceManager.GetString("TodayCommaWithFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenCreatedText() As String
            Get
                Return ResourceManager.GetString("TokenCreatedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenHeaderText() As String
            Get
                Return ResourceManager.GetString("TokenHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TokenStatusHeaderText() As String
            Get
                Return ResourceManager.GetString("TokenStatusHeaderText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TomorrowCommaWithFormatText() As String
            Get
                Return ResourceManager.GetString("TomorrowCommaWithFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UnlockUserNameText() As String
            Get
                Return ResourceManager.GetString("UnlockUserNameText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingContactStreamUrlErrorText() As String
            Get
                Return ResourceManager.GetString("UpdatingContactStreamUrlErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdatingSecurityGroupsInDirectoryDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("UpdatingSecurityGroupsInDirectoryDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseACustomUserSecurityDatabaseText() As String
            Get
                Return ResourceManager.GetString("UseACustomUserSecurityDatabaseText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseLDAPAuthText() As String
            Get
                Return ResourceManager.GetString("UseLDAPAuthText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserAccountDisabledTooltip() As String
            Get
                Return ResourceManager.GetString("UserAccountDisabledTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserAccountTooltip() As String
            Get
                Return ResourceManager.GetString("UserAccountTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserAndContactManagementText() As String
            Get
                Return ResourceManager.GetString("UserAndContactManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserCanEditAnyHourAnyStationText() As String
            Get
                Return ResourceManager.GetString("UserCanEditAnyHourAnyStationText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserCannotBeFoundErrorText() As String
            Get
                Return ResourceManager.GetString("UserCannotBeFoundErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserCanOnlyEditTheseStationsText() As String
            Get
                Return ResourceManager.GetString("UserCanOnlyEditTheseStationsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserColonText() As String
            Get
                Return ResourceManager.GetString("UserColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserHistoryText() As String
            Get
                Return ResourceManager.GetString("UserHistoryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserManagementText() As String
            Get
                Return ResourceManager.GetString("UserManagementText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Username() As String
            Get
                Return ResourceManager.GetString("Username", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameAlreadyExistsErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameAlreadyExistsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameCannotBeEmptyErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameCannotBeEmptyErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameColonText() As String
            Get
                Return ResourceManager.GetString("UsernameColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameFieldEmptyErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameFieldEmptyErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameInUseErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameInUseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameNotSoftwareAccountErrorText() As String
            Get
                Return ResourceManager.GetString("UsernameNotSoftwareAccountErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernameOrEmailWatermarkText() As String
            Get
                Return ResourceManager.GetString("UsernameOrEmailWatermarkText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernamePasswordNoMatchErrorText() As String
            Get
                Return ResourceManager.GetString("UsernamePasswordNoMatchErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsernamePasswordNotValidErrorText() As String
            Get
                Return ResourceManager.GetString("UsernamePasswordNotValidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserNotFoundErrorText() As String
            Get
                Return ResourceManager.GetString("UserNotFoundErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserOptionsColonText() As String
            Get
                Return ResourceManager.GetString("UserOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserPassOTPNotMatchErrorText() As String
            Get
                Return ResourceManager.GetString("UserPassOTPNotMatchErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserSecuritySettingsText() As String
            Get
                Return ResourceManager.GetString("UserSecuritySettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UsersOnlyText() As String
            Get
                Return ResourceManager.GetString("UsersOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserSummaryReportText() As String
            Get
                Return ResourceManager.GetString("UserSummaryReportText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserSummaryText() As String
            Get
                Return ResourceManager.GetString("UserSummaryText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UserTokenInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("UserTokenInvalidErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSecurityGroupPermissionsText() As String
            Get
                Return ResourceManager.GetString("UseSecurityGroupPermissionsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UseSpecificPermissionsColonText() As String
            Get
                Return ResourceManager.GetString("UseSpecificPermissionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VerifyingAndSavingYourOneTimePINInfoText() As String
            Get
                Return ResourceManager.GetString("VerifyingAndSavingYourOneTimePINInfoText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewDirectoryHistoryTooltip() As String
            Get
                Return ResourceManager.GetString("ViewDirectoryHistoryTooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ViewOnlyText() As String
            Get
                Return ResourceManager.GetString("ViewOnlyText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property VoiceSettingsColonText() As String
            Get
                Return ResourceManager.GetString("VoiceSettingsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhatNameThisNewTokenPromptText() As String
            Get
                Return ResourceManager.GetString("WhatNameThisNewTokenPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WhenStartingAnAppColonText() As String
            Get
                Return ResourceManager.GetString("WhenStartingAnAppColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WholeWordText() As String
            Get
                Return ResourceManager.GetString("WholeWordText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WindowsLoginColonText() As String
            Get
                Return ResourceManager.GetString("WindowsLoginColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WindowsLoginText() As String
            Get
                Return ResourceManager.GetString("WindowsLoginText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingContactCategoriesToTheDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("WritingContactCategoriesToTheDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingContactErrorText() As String
            Get
                Return ResourceManager.GetString("WritingContactErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingDirectorySettingsErrorText() As String
            Get
                Return ResourceManager.GetString("WritingDirectorySettingsErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSecurityGroupsToTheDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("WritingSecurityGroupsToTheDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingSecurityGroupToDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("WritingSecurityGroupToDatabaseErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesterdayCommaWithFormatText() As String
            Get
                Return ResourceManager.GetString("YesterdayCommaWithFormatText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterAll6DigitsOfYourPINCodeText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterAll6DigitsOfYourPINCodeText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterNameErrorText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouMustEnterUsernameToUseDirectoryErrorText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterUsernameToUseDirectoryErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourOneTimePINInformationHasBeenSavedText() As String
            Get
                Return ResourceManager.GetString("YourOneTimePINInformationHasBeenSavedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YourPasswordHasBeenChangedText() As String
            Get
                Return ResourceManager.GetString("YourPasswordHasBeenChangedText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YouSelectedChangePasswordButSysAdminNotAllowedText() As String
            Get
                Return ResourceManager.GetString("YouSelectedChangePasswordButSysAdminNotAllowedText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
