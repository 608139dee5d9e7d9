Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class Directory6UIStringResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.Directory6.Directory6UIStringResources", GetType(Directory6UIStringResources).Assembly)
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
        
        Public Shared ReadOnly Property AddingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("AddingCategoryErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllApplicationAreasText() As String
            Get
                Return ResourceManager.GetString("AllApplicationAreasText", resourceCulture)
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
        
        Public Shared ReadOnly Property AllUsersText() As String
            Get
                Return ResourceManager.GetString("AllUsersText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ApplicationColonText() As String
            Get
                Return ResourceManager.GetString("ApplicationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AssignedContactToOtherSecurityGroupPromptText() As String
            Get
                Return ResourceManager.GetString("AssignedContactToOtherSecurityGroupPromptText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BlankPasswordsDisabledWarningText() As String
            Get
                Return ResourceManager.GetString("BlankPasswordsDisabledWarningText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GaldeLioContactsAndUsersDirectoryText() As String
            Get
                Return ResourceManager.GetString("GaldeLioContactsAndUsersDirectoryText", resourceCulture)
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
        
        Public Shared ReadOnly Property CompanyColonText() As String
            Get
                Return ResourceManager.GetString("CompanyColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ContactAlreadyDeletedText() As String
            Get
                Return ResourceManager.GetString("ContactAlreadyDeletedText", resourceCulture)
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
        
        Public Shared ReadOnly Property ContactRestoredWarningText() As String
            Get
                Return ResourceManager.GetString("ContactRestoredWarningText", resourceCulture)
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
        
        Public Shared ReadOnly Property CopyLicenseInformationTooltip() As String
            Get
                Return ResourceManager.GetString("CopyLicenseInformationTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingNewContactErrorText() As String
            Get
                Return ResourceManager.GetString("CreatingNewContactErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DateSlashTime1Text() As String
            Get
                Return ResourceManager.GetString("DateSlashTime1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DaycodeInfoText2() As String
            Get
                Return ResourceManager.GetString("DaycodeInfoText2", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DaycodeLoginInfoText() As String
            Get
                Return ResourceManager.GetString("DaycodeLoginInfoText", resourceCulture)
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
        
        Public Shared ReadOnly Property DeletingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("DeletingCategoryErrorText", resourceCulture)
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
        
        Public Shared ReadOnly Property ExportToVCardDialogText() As String
            Get
                Return ResourceManager.GetString("ExportToVCardDialogText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FaxColonText() As String
            Get
                Return ResourceManager.GetString("FaxColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FullNameColonText() As String
            Get
                Return ResourceManager.GetString("FullNameColonText", resourceCulture)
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
        
        Public Shared ReadOnly Property ItemReference1Text() As String
            Get
                Return ResourceManager.GetString("ItemReference1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ItemReference2Text() As String
            Get
                Return ResourceManager.GetString("ItemReference2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property JobTitleColonText() As String
            Get
                Return ResourceManager.GetString("JobTitleColonText", resourceCulture)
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
        
        Public Shared ReadOnly Property LocationHeaderText() As String
            Get
                Return ResourceManager.GetString("LocationHeaderText", resourceCulture)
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
        
        Public Shared ReadOnly Property LoginWindowHintText() As String
            Get
                Return ResourceManager.GetString("LoginWindowHintText", resourceCulture)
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
        
        Public Shared ReadOnly Property NewCategoryPromptText() As String
            Get
                Return ResourceManager.GetString("NewCategoryPromptText", resourceCulture)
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
        
        Public Shared ReadOnly Property OTPHasBeenRemovedText() As String
            Get
                Return ResourceManager.GetString("OTPHasBeenRemovedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OTPRequiresCompanyNameText() As String
            Get
                Return ResourceManager.GetString("OTPRequiresCompanyNameText", resourceCulture)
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
        
        Public Shared ReadOnly Property PleaseEnterPasswordConfirmationColonText() As String
            Get
                Return ResourceManager.GetString("PleaseEnterPasswordConfirmationColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PSquidLicenseNameInfoText() As String
            Get
                Return ResourceManager.GetString("PSquidLicenseNameInfoText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingSecurityGroupPermissionsErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingSecurityGroupPermissionsErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemovingCategoryErrorText() As String
            Get
                Return ResourceManager.GetString("RemovingCategoryErrorText", resourceCulture)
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
        
        Public Shared ReadOnly Property RestrictStationAccessRequiresStationWarningText() As String
            Get
                Return ResourceManager.GetString("RestrictStationAccessRequiresStationWarningText", resourceCulture)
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
        
        Public Shared ReadOnly Property SecurityGroupCannotBeNullText() As String
            Get
                Return ResourceManager.GetString("SecurityGroupCannotBeNullText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SqlServerConnectionTestedOKText() As String
            Get
                Return ResourceManager.GetString("SqlServerConnectionTestedOKText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StreamUrlMustBeHttpOrHttpsText() As String
            Get
                Return ResourceManager.GetString("StreamUrlMustBeHttpOrHttpsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SystemEventsText() As String
            Get
                Return ResourceManager.GetString("SystemEventsText", resourceCulture)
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
        
        Public Shared ReadOnly Property ThisApplicationRequiresMicrosoftSQLServer2012OrLaterText() As String
            Get
                Return ResourceManager.GetString("ThisApplicationRequiresMicrosoftSQLServer2012OrLaterText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnnamedContactText() As String
            Get
                Return ResourceManager.GetString("UnnamedContactText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UnnamedUserText() As String
            Get
                Return ResourceManager.GetString("UnnamedUserText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UntitledContactText() As String
            Get
                Return ResourceManager.GetString("UntitledContactText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Username() As String
            Get
                Return ResourceManager.GetString("Username", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsersDatabaseText() As String
            Get
                Return ResourceManager.GetString("UsersDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ViewDirectoryHistoryTooltip() As String
            Get
                Return ResourceManager.GetString("ViewDirectoryHistoryTooltip", resourceCulture)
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
    End Class
End Namespace
