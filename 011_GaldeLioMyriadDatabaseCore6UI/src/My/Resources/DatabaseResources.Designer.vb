Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module DatabaseResources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.UI.Resources", GetType(DatabaseResources).Assembly)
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
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Edit Status.  Do not enter any verbose descriptors, just the status &lt;br&gt; as it is generated inadvertently by the edit &lt;font face=&apos;consolas&apos; size=3&gt;, &lt;/font&gt; etc&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property AdjustStatusText() As String
            Get
                Return ResourceManager.GetString("AdjustStatusText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Change end of serial to be:.
        '''</summary>
        Friend ReadOnly Property ChangeEndOfSerialText() As String
            Get
                Return ResourceManager.GetString("ChangeEndOfSerialText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Click on the hour to edit. &lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property EditHourText() As String
            Get
                Return ResourceManager.GetString("EditHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit start time of playback:.
        '''</summary>
        Friend ReadOnly Property EditSoftTimeText() As String
            Get
                Return ResourceManager.GetString("EditSoftTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New time.
        '''</summary>
        Friend ReadOnly Property NewTimeText() As String
            Get
                Return ResourceManager.GetString("NewTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to &lt;html&gt;Original time:&lt;/html&gt;.
        '''</summary>
        Friend ReadOnly Property OriginalTimeText() As String
            Get
                Return ResourceManager.GetString("OriginalTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit Time.
        '''</summary>
        Friend ReadOnly Property WindowTitleEditSoftTimeText() As String
            Get
                Return ResourceManager.GetString("WindowTitleEditSoftTimeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Add new clock.
        '''</summary>
        Friend ReadOnly Property AddNewClockText() As String
            Get
                Return ResourceManager.GetString("AddNewClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All current presenters names.
        '''</summary>
        Friend ReadOnly Property AllCurrentPresentersNamesText() As String
            Get
                Return ResourceManager.GetString("AllCurrentPresentersNamesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All stations.
        '''</summary>
        Friend ReadOnly Property AllStationsText() As String
            Get
                Return ResourceManager.GetString("AllStationsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to All valid attribute names in myriad v 4 se database have been successfully imported.
        '''</summary>
        Friend ReadOnly Property AllValidAttributeNamesInMyriadV4SeDatabaseHaveBeenSuccessfullyImportedText() As String
            Get
                Return ResourceManager.GetString("AllValidAttributeNamesInMyriadV4SeDatabaseHaveBeenSuccessfullyImportedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Allocating destination media ids.
        '''</summary>
        Friend ReadOnly Property AllocatingDestinationMediaIdsText() As String
            Get
                Return ResourceManager.GetString("AllocatingDestinationMediaIdsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Any new categories attributes have been imported from rcs selector database.
        '''</summary>
        Friend ReadOnly Property AnyNewCategoriesAttributesHaveBeenImportedFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("AnyNewCategoriesAttributesHaveBeenImportedFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to cancel this import question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToCancelThisImportQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelThisImportQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to cancel this update question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToCancelThisUpdateQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCancelThisUpdateQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to copy all names other info from station {0} this will overwrite names colours etc {1}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToCopyAllNamesOtherInfoFromStationValueThisWillOverwriteNamesColoursEtcText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToCopyAllNamesOtherInfoFromStationValueThisWillOverwriteNamesColoursEtcText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to delete {0}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToDelete0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDelete0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to delete preset {0} question {1}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToDeletePresetValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeletePresetValueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to delete the media item for this voice link question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToDeleteTheMediaItemForThisVoiceLinkQuestion() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToDeleteTheMediaItemForThisVoiceLinkQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to import all names from: {0}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToImportAllNamesFromColonText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportAllNamesFromColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to import attribute names IE category style characteristic etc names from:.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToImportAttributeNamesIECategoryStyleCharacteristicEtcNamesFromColonText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportAttributeNamesIECategoryStyleCharacteristicEtcNamesFromColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to import weightings etc from {0}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToImportWeightingsEtcFromValueText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportWeightingsEtcFromValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to make this the default {0} question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToMakeThisTheDefaultValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToMakeThisTheDefaultValueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to remove all adverts from unplayed breaks for specified hours question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToRemoveAllAdvertsFromUnplayedBreaksForSpecifiedHoursQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveAllAdvertsFromUnplayedBreaksForSpecifiedHoursQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to remove schedule from start to end question {0} {1}.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToRemoveScheduleFromStartToEndQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRemoveScheduleFromStartToEndQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to reset date range for {0} question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToResetDateRangeFor0QuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToResetDateRangeFor0QuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to restore {0} question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToRestoreValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToRestoreValueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to save these settings as default prompt.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToSaveTheseSettingsAsDefaultPromptText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSaveTheseSettingsAsDefaultPromptText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to switch to live read script {0} question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToSwitchToLiveReadScriptValueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Are you sure you want to update all titling categorisation info in log from their media items for specified hours question.
        '''</summary>
        Friend ReadOnly Property AreYouSureYouWantToUpdateAllTitlingCategorisationInfoInLogFromTheirMediaItemsForSpecifiedHoursQuestionText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToUpdateAllTitlingCategorisationInfoInLogFromTheirMediaItemsForSpecifiedHoursQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Assignment set.
        '''</summary>
        Friend ReadOnly Property AssignmentSetText() As String
            Get
                Return ResourceManager.GetString("AssignmentSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Audio options.
        '''</summary>
        Friend ReadOnly Property AudioOptionsText() As String
            Get
                Return ResourceManager.GetString("AudioOptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Because this station ISA child gets its attributes from that station do you want to continue edit attributes question {0} {1} {2}.
        '''</summary>
        Friend ReadOnly Property BecauseThisStationISAChildGetsItsAttributesFromThatStationDoYouWantToContinueEditAttributesQuestionText() As String
            Get
                Return ResourceManager.GetString("BecauseThisStationISAChildGetsItsAttributesFromThatStationDoYouWantToContinueEditAttributesQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Begin importing {0} items question.
        '''</summary>
        Friend ReadOnly Property BeginImportingValueItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("BeginImportingValueItemsQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Begin updating {0} items question.
        '''</summary>
        Friend ReadOnly Property BeginUpdatingValueItemsQuestionText() As String
            Get
                Return ResourceManager.GetString("BeginUpdatingValueItemsQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Categories attributes were imported from ixde lin database.
        '''</summary>
        Friend ReadOnly Property CategoriesAttributesWereImportedFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("CategoriesAttributesWereImportedFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Category goals.
        '''</summary>
        Friend ReadOnly Property CategoryGoalsText() As String
            Get
                Return ResourceManager.GetString("CategoryGoalsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Char count.
        '''</summary>
        Friend ReadOnly Property CharCountText() As String
            Get
                Return ResourceManager.GetString("CharCountText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Check for duplicates.
        '''</summary>
        Friend ReadOnly Property CheckForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("CheckForDuplicatesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Check that items to import do not already exist in myriad playout.
        '''</summary>
        Friend ReadOnly Property CheckThatItemsToImportDoNotAlreadyExistInMyriadPlayoutText() As String
            Get
                Return ResourceManager.GetString("CheckThatItemsToImportDoNotAlreadyExistInMyriadPlayoutText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Clock assignments for: {0}.
        '''</summary>
        Friend ReadOnly Property ClockAssignmentsForColonValueText() As String
            Get
                Return ResourceManager.GetString("ClockAssignmentsForColonValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Clock line has one or more same items specified for must have as well as must not have {0} {1}.
        '''</summary>
        Friend ReadOnly Property ClockLineHasOneOrMoreSameItemsSpecifiedForMustHaveAsWellAsMustNotHaveText() As String
            Get
                Return ResourceManager.GetString("ClockLineHasOneOrMoreSameItemsSpecifiedForMustHaveAsWellAsMustNotHaveText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Configure destination media items for import.
        '''</summary>
        Friend ReadOnly Property ConfigureDestinationMediaItemsForImportText() As String
            Get
                Return ResourceManager.GetString("ConfigureDestinationMediaItemsForImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copy clock assignment set.
        '''</summary>
        Friend ReadOnly Property CopyClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("CopyClockAssignmentSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copy of {0}.
        '''</summary>
        Friend ReadOnly Property CopyOfValueText() As String
            Get
                Return ResourceManager.GetString("CopyOfValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copying attributes.
        '''</summary>
        Friend ReadOnly Property CopyingAttributesText() As String
            Get
                Return ResourceManager.GetString("CopyingAttributesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Copying hour restrictions presets from ixde lin database.
        '''</summary>
        Friend ReadOnly Property CopyingHourRestrictionsPresetsFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("CopyingHourRestrictionsPresetsFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Create import schedule template.
        '''</summary>
        Friend ReadOnly Property CreateImportScheduleTemplateText() As String
            Get
                Return ResourceManager.GetString("CreateImportScheduleTemplateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Created for:.
        '''</summary>
        Friend ReadOnly Property CreatedForColonText() As String
            Get
                Return ResourceManager.GetString("CreatedForColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current hour in {1} {2} hour format.
        '''</summary>
        Friend ReadOnly Property CurrentHourIn12HourFormatText() As String
            Get
                Return ResourceManager.GetString("CurrentHourIn12HourFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current hour in 24 hour format.
        '''</summary>
        Friend ReadOnly Property CurrentHourIn24HourFormatText() As String
            Get
                Return ResourceManager.GetString("CurrentHourIn24HourFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current hour.
        '''</summary>
        Friend ReadOnly Property CurrentHourText() As String
            Get
                Return ResourceManager.GetString("CurrentHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current hour with leading zero.
        '''</summary>
        Friend ReadOnly Property CurrentHourWithLeadingZeroText() As String
            Get
                Return ResourceManager.GetString("CurrentHourWithLeadingZeroText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current presenter login name.
        '''</summary>
        Friend ReadOnly Property CurrentPresenterLoginNameText() As String
            Get
                Return ResourceManager.GetString("CurrentPresenterLoginNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current presenter name.
        '''</summary>
        Friend ReadOnly Property CurrentPresenterNameText() As String
            Get
                Return ResourceManager.GetString("CurrentPresenterNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current show clock name.
        '''</summary>
        Friend ReadOnly Property CurrentShowClockNameText() As String
            Get
                Return ResourceManager.GetString("CurrentShowClockNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current show name.
        '''</summary>
        Friend ReadOnly Property CurrentShowNameText() As String
            Get
                Return ResourceManager.GetString("CurrentShowNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current show title.
        '''</summary>
        Friend ReadOnly Property CurrentShowTitleText() As String
            Get
                Return ResourceManager.GetString("CurrentShowTitleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current user login name.
        '''</summary>
        Friend ReadOnly Property CurrentUserLoginNameText() As String
            Get
                Return ResourceManager.GetString("CurrentUserLoginNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Current user name.
        '''</summary>
        Friend ReadOnly Property CurrentUserNameText() As String
            Get
                Return ResourceManager.GetString("CurrentUserNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Database not valid myriad v 4 se database so cannot be imported from {0}.
        '''</summary>
        Friend ReadOnly Property DatabaseNotValidMyriadV4SeDatabaseSoCannotBeImportedFromText() As String
            Get
                Return ResourceManager.GetString("DatabaseNotValidMyriadV4SeDatabaseSoCannotBeImportedFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Database {0} not valid myriad playout v 4 database so cannot be imported from.
        '''</summary>
        Friend ReadOnly Property DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText() As String
            Get
                Return ResourceManager.GetString("DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Day when run.
        '''</summary>
        Friend ReadOnly Property DayWhenRunText() As String
            Get
                Return ResourceManager.GetString("DayWhenRunText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Destination media.
        '''</summary>
        Friend ReadOnly Property DestinationMediaText() As String
            Get
                Return ResourceManager.GetString("DestinationMediaText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Device {0} line {1}.
        '''</summary>
        Friend ReadOnly Property DeviceValueLineValueText() As String
            Get
                Return ResourceManager.GetString("DeviceValueLineValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Displaying save as dialog to determine location to export CSV file to.
        '''</summary>
        Friend ReadOnly Property DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogToDetermineLocationToExportCSVFileToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Displaying save as dialog window to determine location to export file to error.
        '''</summary>
        Friend ReadOnly Property DisplayingSaveAsDialogWindowToDetermineLocationToExportFileToErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingSaveAsDialogWindowToDetermineLocationToExportFileToErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Displaying schedule hour information report.
        '''</summary>
        Friend ReadOnly Property DisplayingScheduleHourInformationReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingScheduleHourInformationReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Displaying schedule warnings report.
        '''</summary>
        Friend ReadOnly Property DisplayingScheduleWarningsReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingScheduleWarningsReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Displaying station enabler licensing window error.
        '''</summary>
        Friend ReadOnly Property DisplayingStationEnablerLicensingWindowErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingStationEnablerLicensingWindowErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do not have required permissions to see user history for this hour.
        '''</summary>
        Friend ReadOnly Property DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText() As String
            Get
                Return ResourceManager.GetString("DoNotHaveRequiredPermissionsToSeeUserHistoryForThisHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to clear all existing items from list before loading pre saved list question.
        '''</summary>
        Friend ReadOnly Property DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToClearAllExistingItemsFromListBeforeLoadingPreSavedListQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Do you want to stop import question.
        '''</summary>
        Friend ReadOnly Property DoYouWantToStopImportQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToStopImportQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit clock.
        '''</summary>
        Friend ReadOnly Property EditClockText() As String
            Get
                Return ResourceManager.GetString("EditClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Edit future move for {0}.
        '''</summary>
        Friend ReadOnly Property EditFutureMoveForValueText() As String
            Get
                Return ResourceManager.GetString("EditFutureMoveForValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter ilm album track id numbers separated by space or hyphen EG albumid tracknumber EG 123451.
        '''</summary>
        Friend ReadOnly Property EnterIlmAlbumTrackIdNumbersSeparatedBySpaceOrHyphenEGAlbumidTracknumberEG123451Text() As String
            Get
                Return ResourceManager.GetString("EnterIlmAlbumTrackIdNumbersSeparatedBySpaceOrHyphenEGAlbumidTracknumberEG123451Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter name for this new set:.
        '''</summary>
        Friend ReadOnly Property EnterNameForThisNewSetColonText() As String
            Get
                Return ResourceManager.GetString("EnterNameForThisNewSetColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Enter new name for {0}:.
        '''</summary>
        Friend ReadOnly Property EnterNewNameForValueColonText() As String
            Get
                Return ResourceManager.GetString("EnterNewNameForValueColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Export filename cannot be empty.
        '''</summary>
        Friend ReadOnly Property ExportFilenameCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("ExportFilenameCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Export filename has different file extension to audio format.
        '''</summary>
        Friend ReadOnly Property ExportFilenameHasDifferentFileExtensionToAudioFormatText() As String
            Get
                Return ResourceManager.GetString("ExportFilenameHasDifferentFileExtensionToAudioFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Filter min max item caption {0} {1}.
        '''</summary>
        Friend ReadOnly Property FilterMinMaxItemCaptionText() As String
            Get
                Return ResourceManager.GetString("FilterMinMaxItemCaptionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Following clock assignment sets did not import values {0} {1}.
        '''</summary>
        Friend ReadOnly Property FollowingClockAssignmentSetsDidNotImportValuesText() As String
            Get
                Return ResourceManager.GetString("FollowingClockAssignmentSetsDidNotImportValuesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Following clocks did not import values {0} {1}.
        '''</summary>
        Friend ReadOnly Property FollowingClocksDidNotImportValuesText() As String
            Get
                Return ResourceManager.GetString("FollowingClocksDidNotImportValuesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Following files could not be added:.
        '''</summary>
        Friend ReadOnly Property FollowingFilesCouldNotBeAddedColonText() As String
            Get
                Return ResourceManager.GetString("FollowingFilesCouldNotBeAddedColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Following station exports failed {0} {1}.
        '''</summary>
        Friend ReadOnly Property FollowingStationExportsFailedValueText() As String
            Get
                Return ResourceManager.GetString("FollowingStationExportsFailedValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Future moves report {0}:.
        '''</summary>
        Friend ReadOnly Property FutureMovesReportValueColonText() As String
            Get
                Return ResourceManager.GetString("FutureMovesReportValueColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Getting connection to database to update station attributes.
        '''</summary>
        Friend ReadOnly Property GettingConnectionToDatabaseToUpdateStationAttributesText() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToUpdateStationAttributesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Hour when run.
        '''</summary>
        Friend ReadOnly Property HourWhenRunText() As String
            Get
                Return ResourceManager.GetString("HourWhenRunText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import category type style etc names from myriad v 4 or se database.
        '''</summary>
        Friend ReadOnly Property ImportCategoryTypeStyleEtcNamesFromMyriadV4OrSeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportCategoryTypeStyleEtcNamesFromMyriadV4OrSeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import from ilm.
        '''</summary>
        Friend ReadOnly Property ImportFromIlmText() As String
            Get
                Return ResourceManager.GetString("ImportFromIlmText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import log from log files.
        '''</summary>
        Friend ReadOnly Property ImportLogFromLogFilesText() As String
            Get
                Return ResourceManager.GetString("ImportLogFromLogFilesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import media files.
        '''</summary>
        Friend ReadOnly Property ImportMediaFilesText() As String
            Get
                Return ResourceManager.GetString("ImportMediaFilesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import media summary.
        '''</summary>
        Friend ReadOnly Property ImportMediaSummaryText() As String
            Get
                Return ResourceManager.GetString("ImportMediaSummaryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import media wizard.
        '''</summary>
        Friend ReadOnly Property ImportMediaWizardText() As String
            Get
                Return ResourceManager.GetString("ImportMediaWizardText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import report filename prefix.
        '''</summary>
        Friend ReadOnly Property ImportReportFilenamePrefixText() As String
            Get
                Return ResourceManager.GetString("ImportReportFilenamePrefixText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import report has been saved to {0} do you want to see in explorer question {1}.
        '''</summary>
        Friend ReadOnly Property ImportReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("ImportReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Import results.
        '''</summary>
        Friend ReadOnly Property ImportResultsText() As String
            Get
                Return ResourceManager.GetString("ImportResultsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Importing audio metadata.
        '''</summary>
        Friend ReadOnly Property ImportingAudioMetadataText() As String
            Get
                Return ResourceManager.GetString("ImportingAudioMetadataText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Imports media files and or metadata into myriad.
        '''</summary>
        Friend ReadOnly Property ImportsMediaFilesAndOrMetadataIntoMyriadText() As String
            Get
                Return ResourceManager.GetString("ImportsMediaFilesAndOrMetadataIntoMyriadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Initialising....
        '''</summary>
        Friend ReadOnly Property InitialisingEllipsisText() As String
            Get
                Return ResourceManager.GetString("InitialisingEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Installing station enabler code error.
        '''</summary>
        Friend ReadOnly Property InstallingStationEnablerCodeErrorText() As String
            Get
                Return ResourceManager.GetString("InstallingStationEnablerCodeErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Loading list from {0} error.
        '''</summary>
        Friend ReadOnly Property LoadingListFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("LoadingListFromValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Locked:.
        '''</summary>
        Friend ReadOnly Property LockedColonText() As String
            Get
                Return ResourceManager.GetString("LockedColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media browser.
        '''</summary>
        Friend ReadOnly Property MediaBrowserText() As String
            Get
                Return ResourceManager.GetString("MediaBrowserText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media id must be between 1 and {0}.
        '''</summary>
        Friend ReadOnly Property MediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("MediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media statistics report.
        '''</summary>
        Friend ReadOnly Property MediaStatisticsReportText() As String
            Get
                Return ResourceManager.GetString("MediaStatisticsReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Media used by report: {0}.
        '''</summary>
        Friend ReadOnly Property MediaUsedByReportColonText() As String
            Get
                Return ResourceManager.GetString("MediaUsedByReportColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Move date in past are you sure you want to continue question.
        '''</summary>
        Friend ReadOnly Property MoveDateInPastAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("MoveDateInPastAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New clock assignment set.
        '''</summary>
        Friend ReadOnly Property NewClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("NewClockAssignmentSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to New date range overlaps with {0}.
        '''</summary>
        Friend ReadOnly Property NewDateRangeOverlapsWithText() As String
            Get
                Return ResourceManager.GetString("NewDateRangeOverlapsWithText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next day.
        '''</summary>
        Friend ReadOnly Property NextDayText() As String
            Get
                Return ResourceManager.GetString("NextDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next hour in {1} {2} hour format.
        '''</summary>
        Friend ReadOnly Property NextHourIn12HourFormatText() As String
            Get
                Return ResourceManager.GetString("NextHourIn12HourFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next hour in 24 hour format.
        '''</summary>
        Friend ReadOnly Property NextHourIn24HourFormatText() As String
            Get
                Return ResourceManager.GetString("NextHourIn24HourFormatText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next hour.
        '''</summary>
        Friend ReadOnly Property NextHourText() As String
            Get
                Return ResourceManager.GetString("NextHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Next hour with leading zero.
        '''</summary>
        Friend ReadOnly Property NextHourWithLeadingZeroText() As String
            Get
                Return ResourceManager.GetString("NextHourWithLeadingZeroText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No auto track database name.
        '''</summary>
        Friend ReadOnly Property NoAutoTrackDatabaseNameText() As String
            Get
                Return ResourceManager.GetString("NoAutoTrackDatabaseNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No duplicates found.
        '''</summary>
        Friend ReadOnly Property NoDuplicatesFoundText() As String
            Get
                Return ResourceManager.GetString("NoDuplicatesFoundText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No items were added to list to import.
        '''</summary>
        Friend ReadOnly Property NoItemsWereAddedToListToImportText() As String
            Get
                Return ResourceManager.GetString("NoItemsWereAddedToListToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No ixde lin databases on this sql server.
        '''</summary>
        Friend ReadOnly Property NoIxdeLinDatabasesOnThisSqlServerText() As String
            Get
                Return ResourceManager.GetString("NoIxdeLinDatabasesOnThisSqlServerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to No scheduled logs available with brackets.
        '''</summary>
        Friend ReadOnly Property NoScheduledLogsAvailableWithBracketsText() As String
            Get
                Return ResourceManager.GetString("NoScheduledLogsAvailableWithBracketsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening connection to myriad v 4 se database {0}.
        '''</summary>
        Friend ReadOnly Property OpeningConnectionToMyriadV4SeDatabaseValueText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToMyriadV4SeDatabaseValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening import report error.
        '''</summary>
        Friend ReadOnly Property OpeningImportReportErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningImportReportErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Opening update report error.
        '''</summary>
        Friend ReadOnly Property OpeningUpdateReportErrorText() As String
            Get
                Return ResourceManager.GetString("OpeningUpdateReportErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Other options these are disabled they are already turned on in database settings.
        '''</summary>
        Friend ReadOnly Property OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("OtherOptionsTheseAreDisabledTheyAreAlreadyTurnedOnInDatabaseSettingsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Path to list file to read from cannot be empty.
        '''</summary>
        Friend ReadOnly Property PathToListFileToReadFromCannotBeEmptyText() As String
            Get
                Return ResourceManager.GetString("PathToListFileToReadFromCannotBeEmptyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Plays.
        '''</summary>
        Friend ReadOnly Property PlaysText() As String
            Get
                Return ResourceManager.GetString("PlaysText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Previous day.
        '''</summary>
        Friend ReadOnly Property PreviousDayText() As String
            Get
                Return ResourceManager.GetString("PreviousDayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Previous hour.
        '''</summary>
        Friend ReadOnly Property PreviousHourText() As String
            Get
                Return ResourceManager.GetString("PreviousHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Process that sends logs to station exports did not return correctly.
        '''</summary>
        Friend ReadOnly Property ProcessThatSendsLogsToStationExportsDidNotReturnCorrectlyText() As String
            Get
                Return ResourceManager.GetString("ProcessThatSendsLogsToStationExportsDidNotReturnCorrectlyText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Range end media id must be between 1 and {0}.
        '''</summary>
        Friend ReadOnly Property RangeEndMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("RangeEndMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Range start media id must be between 1 and {0}.
        '''</summary>
        Friend ReadOnly Property RangeStartMediaIdMustBeBetween1AndValueText() As String
            Get
                Return ResourceManager.GetString("RangeStartMediaIdMustBeBetween1AndValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading attributes EG categories etc from myriad v 4 se database.
        '''</summary>
        Friend ReadOnly Property ReadingAttributesEGCategoriesEtcFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingAttributesEGCategoriesEtcFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading basic information from selected database.
        '''</summary>
        Friend ReadOnly Property ReadingBasicInformationFromSelectedDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingBasicInformationFromSelectedDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading categories attributes from ixde lin database.
        '''</summary>
        Friend ReadOnly Property ReadingCategoriesAttributesFromIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading categories attributes from music {1} database.
        '''</summary>
        Friend ReadOnly Property ReadingCategoriesAttributesFromMusic1DatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromMusic1DatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading categories attributes from rcs selector database.
        '''</summary>
        Friend ReadOnly Property ReadingCategoriesAttributesFromRcsSelectorDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingCategoriesAttributesFromRcsSelectorDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading files from {0} error.
        '''</summary>
        Friend ReadOnly Property ReadingFilesFromValueErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingFilesFromValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading hour start history from user history database.
        '''</summary>
        Friend ReadOnly Property ReadingHourStartHistoryFromUserHistoryDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingHourStartHistoryFromUserHistoryDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading ixde lin databases on sql server {0}.
        '''</summary>
        Friend ReadOnly Property ReadingIxdeLinDatabasesOnSqlServerValueText() As String
            Get
                Return ResourceManager.GetString("ReadingIxdeLinDatabasesOnSqlServerValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading log items....
        '''</summary>
        Friend ReadOnly Property ReadingLogItemsEllipsisText() As String
            Get
                Return ResourceManager.GetString("ReadingLogItemsEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading rcs selector databases on sql server {0}.
        '''</summary>
        Friend ReadOnly Property ReadingRcsSelectorDatabasesOnSqlServer0Text() As String
            Get
                Return ResourceManager.GetString("ReadingRcsSelectorDatabasesOnSqlServer0Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading the information from the database.
        '''</summary>
        Friend ReadOnly Property ReadingTheInformationFromTheDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingTheInformationFromTheDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Reading the list of available databases from the profile error.
        '''</summary>
        Friend ReadOnly Property ReadingTheListOfAvailableDatabasesFromTheProfileErrorText() As String
            Get
                Return ResourceManager.GetString("ReadingTheListOfAvailableDatabasesFromTheProfileErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Refreshing log error.
        '''</summary>
        Friend ReadOnly Property RefreshingLogErrorText() As String
            Get
                Return ResourceManager.GetString("RefreshingLogErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Remove value from import list question.
        '''</summary>
        Friend ReadOnly Property RemoveValueFromImportListQuestionText() As String
            Get
                Return ResourceManager.GetString("RemoveValueFromImportListQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Removing adverts.
        '''</summary>
        Friend ReadOnly Property RemovingAdvertsText() As String
            Get
                Return ResourceManager.GetString("RemovingAdvertsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Rename item.
        '''</summary>
        Friend ReadOnly Property RenameItemText() As String
            Get
                Return ResourceManager.GetString("RenameItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Results import.
        '''</summary>
        Friend ReadOnly Property ResultsImportText() As String
            Get
                Return ResourceManager.GetString("ResultsImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Results update process.
        '''</summary>
        Friend ReadOnly Property ResultsUpdateProcessText() As String
            Get
                Return ResourceManager.GetString("ResultsUpdateProcessText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save import report as.
        '''</summary>
        Friend ReadOnly Property SaveImportReportAsText() As String
            Get
                Return ResourceManager.GetString("SaveImportReportAsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save list files to....
        '''</summary>
        Friend ReadOnly Property SaveListFilesToEllipsisText() As String
            Get
                Return ResourceManager.GetString("SaveListFilesToEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Save update report as.
        '''</summary>
        Friend ReadOnly Property SaveUpdateReportAsText() As String
            Get
                Return ResourceManager.GetString("SaveUpdateReportAsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving import report results file to {0} error.
        '''</summary>
        Friend ReadOnly Property SavingImportReportResultsFileToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingImportReportResultsFileToValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving list error.
        '''</summary>
        Friend ReadOnly Property SavingListErrorText() As String
            Get
                Return ResourceManager.GetString("SavingListErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving preset to database error.
        '''</summary>
        Friend ReadOnly Property SavingPresetToDatabaseErrorText() As String
            Get
                Return ResourceManager.GetString("SavingPresetToDatabaseErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving update report error.
        '''</summary>
        Friend ReadOnly Property SavingUpdateReportErrorText() As String
            Get
                Return ResourceManager.GetString("SavingUpdateReportErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Saving update report results file to {0} error.
        '''</summary>
        Friend ReadOnly Property SavingUpdateReportResultsFileToValueErrorText() As String
            Get
                Return ResourceManager.GetString("SavingUpdateReportResultsFileToValueErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schedule from.
        '''</summary>
        Friend ReadOnly Property ScheduleFromText() As String
            Get
                Return ResourceManager.GetString("ScheduleFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schedule links from these categories in this order:.
        '''</summary>
        Friend ReadOnly Property ScheduleLinksFromTheseCategoriesInThisOrderColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleLinksFromTheseCategoriesInThisOrderColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schedule songs from these categories in this order:.
        '''</summary>
        Friend ReadOnly Property ScheduleSongsFromTheseCategoriesInThisOrderColonText() As String
            Get
                Return ResourceManager.GetString("ScheduleSongsFromTheseCategoriesInThisOrderColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schedule to.
        '''</summary>
        Friend ReadOnly Property ScheduleToText() As String
            Get
                Return ResourceManager.GetString("ScheduleToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Schedule warnings report: {0}.
        '''</summary>
        Friend ReadOnly Property ScheduleWarningsReportColonValueText() As String
            Get
                Return ResourceManager.GetString("ScheduleWarningsReportColonValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Scheduled hour.
        '''</summary>
        Friend ReadOnly Property ScheduledHourText() As String
            Get
                Return ResourceManager.GetString("ScheduledHourText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Scheduled log discrepancy report {0}:.
        '''</summary>
        Friend ReadOnly Property ScheduledLogDiscrepancyReportValueColonText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogDiscrepancyReportValueColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Scheduled log hour information report.
        '''</summary>
        Friend ReadOnly Property ScheduledLogHourInformationReportText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogHourInformationReportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Scheduling....
        '''</summary>
        Friend ReadOnly Property SchedulingEllipsisText() As String
            Get
                Return ResourceManager.GetString("SchedulingEllipsisText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Searching for duplicate media error.
        '''</summary>
        Friend ReadOnly Property SearchingForDuplicateMediaErrorText() As String
            Get
                Return ResourceManager.GetString("SearchingForDuplicateMediaErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Searching for files.
        '''</summary>
        Friend ReadOnly Property SearchingForFilesText() As String
            Get
                Return ResourceManager.GetString("SearchingForFilesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select file or databases you want to read information from.
        '''</summary>
        Friend ReadOnly Property SelectFileOrDatabasesYouWantToReadInformationFromText() As String
            Get
                Return ResourceManager.GetString("SelectFileOrDatabasesYouWantToReadInformationFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select file to import.
        '''</summary>
        Friend ReadOnly Property SelectFileToImportText() As String
            Get
                Return ResourceManager.GetString("SelectFileToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select file to save to.
        '''</summary>
        Friend ReadOnly Property SelectFileToSaveToText() As String
            Get
                Return ResourceManager.GetString("SelectFileToSaveToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select folder to import from.
        '''</summary>
        Friend ReadOnly Property SelectFolderToImportFromText() As String
            Get
                Return ResourceManager.GetString("SelectFolderToImportFromText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select items to import.
        '''</summary>
        Friend ReadOnly Property SelectItemsToImportText() As String
            Get
                Return ResourceManager.GetString("SelectItemsToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select ixde lin database.
        '''</summary>
        Friend ReadOnly Property SelectIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select myriad v 4 se database.
        '''</summary>
        Friend ReadOnly Property SelectMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("SelectMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Select source information.
        '''</summary>
        Friend ReadOnly Property SelectSourceInformationText() As String
            Get
                Return ResourceManager.GetString("SelectSourceInformationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Set audio related options for imported media.
        '''</summary>
        Friend ReadOnly Property SetAudioRelatedOptionsForImportedMediaText() As String
            Get
                Return ResourceManager.GetString("SetAudioRelatedOptionsForImportedMediaText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Settings summary.
        '''</summary>
        Friend ReadOnly Property SettingsSummaryText() As String
            Get
                Return ResourceManager.GetString("SettingsSummaryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Start media id must be less than or same as end media id.
        '''</summary>
        Friend ReadOnly Property StartMediaIdMustBeLessThanOrSameAsEndMediaIdText() As String
            Get
                Return ResourceManager.GetString("StartMediaIdMustBeLessThanOrSameAsEndMediaIdText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station information report title.
        '''</summary>
        Friend ReadOnly Property StationInformationReportTitleText() As String
            Get
                Return ResourceManager.GetString("StationInformationReportTitleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Station type.
        '''</summary>
        Friend ReadOnly Property StationTypeText() As String
            Get
                Return ResourceManager.GetString("StationTypeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step {1}:.
        '''</summary>
        Friend ReadOnly Property Step1ColonText() As String
            Get
                Return ResourceManager.GetString("Step1ColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step {2}:.
        '''</summary>
        Friend ReadOnly Property Step2ColonText() As String
            Get
                Return ResourceManager.GetString("Step2ColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step 3:.
        '''</summary>
        Friend ReadOnly Property Step3ColonText() As String
            Get
                Return ResourceManager.GetString("Step3ColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step 4:.
        '''</summary>
        Friend ReadOnly Property Step4ColonText() As String
            Get
                Return ResourceManager.GetString("Step4ColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step 4.
        '''</summary>
        Friend ReadOnly Property Step4Text() As String
            Get
                Return ResourceManager.GetString("Step4Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Step {0}:.
        '''</summary>
        Friend ReadOnly Property StepValueColonText() As String
            Get
                Return ResourceManager.GetString("StepValueColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Summary what information will be written to media items.
        '''</summary>
        Friend ReadOnly Property SummaryWhatInformationWillBeWrittenToMediaItemsText() As String
            Get
                Return ResourceManager.GetString("SummaryWhatInformationWillBeWrittenToMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Summary what will be imported.
        '''</summary>
        Friend ReadOnly Property SummaryWhatWillBeImportedText() As String
            Get
                Return ResourceManager.GetString("SummaryWhatWillBeImportedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There already clock called {0} for this station you must give this clock unique name.
        '''</summary>
        Friend ReadOnly Property ThereAlreadyClockCalledValueForThisStationYouMustGiveThisClockUniqueNameText() As String
            Get
                Return ResourceManager.GetString("ThereAlreadyClockCalledValueForThisStationYouMustGiveThisClockUniqueNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no categories or attributes in this ixde lin database.
        '''</summary>
        Friend ReadOnly Property ThereAreNoCategoriesOrAttributesInThisIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoriesOrAttributesInThisIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no categories or attributes to import.
        '''</summary>
        Friend ReadOnly Property ThereAreNoCategoriesOrAttributesToImportText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoCategoriesOrAttributesToImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no clocks or clock assignment sets in this ixde lin database.
        '''</summary>
        Friend ReadOnly Property ThereAreNoClocksOrClockAssignmentSetsInThisIxdeLinDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoClocksOrClockAssignmentSetsInThisIxdeLinDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no items with title artist that can be checked for duplicates.
        '''</summary>
        Friend ReadOnly Property ThereAreNoItemsWithTitleArtistThatCanBeCheckedForDuplicatesText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoItemsWithTitleArtistThatCanBeCheckedForDuplicatesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no matching attributes in selected station.
        '''</summary>
        Friend ReadOnly Property ThereAreNoMatchingAttributesInSelectedStationText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoMatchingAttributesInSelectedStationText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no rcs selector databases on this sql server.
        '''</summary>
        Friend ReadOnly Property ThereAreNoRcsSelectorDatabasesOnThisSqlServerText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoRcsSelectorDatabasesOnThisSqlServerText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There are no split groups in database to display.
        '''</summary>
        Friend ReadOnly Property ThereAreNoSplitGroupsInDatabaseToDisplayText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoSplitGroupsInDatabaseToDisplayText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There is already {0} called {1}.
        '''</summary>
        Friend ReadOnly Property ThereIsAlreadyValueCalledValueText() As String
            Get
                Return ResourceManager.GetString("ThereIsAlreadyValueCalledValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There no room to add another hour range after last existing hour range.
        '''</summary>
        Friend ReadOnly Property ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText() As String
            Get
                Return ResourceManager.GetString("ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There nothing to import either because none media files could be found or status invalid error {0}.
        '''</summary>
        Friend ReadOnly Property ThereNothingToImportEitherBecauseNoneMediaFilesCouldBeFoundOrStatusInvalidErrorText() As String
            Get
                Return ResourceManager.GetString("ThereNothingToImportEitherBecauseNoneMediaFilesCouldBeFoundOrStatusInvalidErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There nothing to update check status column for reason an item will not update {0}.
        '''</summary>
        Friend ReadOnly Property ThereNothingToUpdateCheckStatusColumnForReasonAnItemWillNotUpdateText() As String
            Get
                Return ResourceManager.GetString("ThereNothingToUpdateCheckStatusColumnForReasonAnItemWillNotUpdateText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There were no clock rules sets found in myriad v 4 se database.
        '''</summary>
        Friend ReadOnly Property ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoClockRulesSetsFoundInMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to There were no global rules sets found in myriad V4SE database..
        '''</summary>
        Friend ReadOnly Property ThereWereNoGlobalRulesSetsFoundInMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ThereWereNoGlobalRulesSetsFoundInMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to These settings have been set as defaults….
        '''</summary>
        Friend ReadOnly Property TheseSettingsHaveBeenSetAsDefaultsText() As String
            Get
                Return ResourceManager.GetString("TheseSettingsHaveBeenSetAsDefaultsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This connection has not been fully configured..
        '''</summary>
        Friend ReadOnly Property ThisConnectionHasNotBeenFullyConfiguredErrorText() As String
            Get
                Return ResourceManager.GetString("ThisConnectionHasNotBeenFullyConfiguredErrorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This export has not been fully configured so cannot handle errors….
        '''</summary>
        Friend ReadOnly Property ThisExportHasNotBeenFullyConfiguredErrorsText() As String
            Get
                Return ResourceManager.GetString("ThisExportHasNotBeenFullyConfiguredErrorsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to This rule only available for stations that have Schedule Pro feature enabled..
        '''</summary>
        Friend ReadOnly Property ThisRuleOnlyAvailableForStationsThatHaveScheduleProFeatureEnabledText() As String
            Get
                Return ResourceManager.GetString("ThisRuleOnlyAvailableForStationsThatHaveScheduleProFeatureEnabledText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to _Title [Presenters].
        '''</summary>
        Friend ReadOnly Property TitlePresentersWithBracketsText() As String
            Get
                Return ResourceManager.GetString("TitlePresentersWithBracketsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Top {0} most played items report: .
        '''</summary>
        Friend ReadOnly Property TopValueMostPlayedItemsReportColonText() As String
            Get
                Return ResourceManager.GetString("TopValueMostPlayedItemsReportColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Top {0} rule fails per hour for: {1}.
        '''</summary>
        Friend ReadOnly Property TopValueRuleFailsPerHourForValueText() As String
            Get
                Return ResourceManager.GetString("TopValueRuleFailsPerHourForValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Un-Scheduling.
        '''</summary>
        Friend ReadOnly Property UnSchedulingText() As String
            Get
                Return ResourceManager.GetString("UnSchedulingText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule links from these categories:.
        '''</summary>
        Friend ReadOnly Property UnscheduleLinksFromTheseCategoriesColonText() As String
            Get
                Return ResourceManager.GetString("UnscheduleLinksFromTheseCategoriesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Unschedule songs from these categories:.
        '''</summary>
        Friend ReadOnly Property UnscheduleSongsFromTheseCategoriesColonText() As String
            Get
                Return ResourceManager.GetString("UnscheduleSongsFromTheseCategoriesColonText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Media Information Wizard.
        '''</summary>
        Friend ReadOnly Property UpdateMediaInformationWizardText() As String
            Get
                Return ResourceManager.GetString("UpdateMediaInformationWizardText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Media Summary.
        '''</summary>
        Friend ReadOnly Property UpdateMediaSummaryText() As String
            Get
                Return ResourceManager.GetString("UpdateMediaSummaryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update_Report_.
        '''</summary>
        Friend ReadOnly Property UpdateReportFilenamePrefixText() As String
            Get
                Return ResourceManager.GetString("UpdateReportFilenamePrefixText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Report has been saved to {0}. Do you want to see in Explorer?.
        '''</summary>
        Friend ReadOnly Property UpdateReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText() As String
            Get
                Return ResourceManager.GetString("UpdateReportHasBeenSavedToValueDoYouWantToSeeInExplorerQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Update Results.
        '''</summary>
        Friend ReadOnly Property UpdateResultsText() As String
            Get
                Return ResourceManager.GetString("UpdateResultsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to updates existing media items with information from file database ({0})….
        '''</summary>
        Friend ReadOnly Property UpdatesExistingMediaItemsWithInformationFromFileDatabaseText() As String
            Get
                Return ResourceManager.GetString("UpdatesExistingMediaItemsWithInformationFromFileDatabaseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Updating media items….
        '''</summary>
        Friend ReadOnly Property UpdatingMediaItemsText() As String
            Get
                Return ResourceManager.GetString("UpdatingMediaItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Use station default parentheses.
        '''</summary>
        Friend ReadOnly Property UseStationDefaultParenthesesText() As String
            Get
                Return ResourceManager.GetString("UseStationDefaultParenthesesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} {1} {2} in station contains items so must have description do you want to be re created automatically question {3} {4} {5}.
        '''</summary>
        Friend ReadOnly Property Value12InStationContainsItemsSoMustHaveDescriptionDoYouWantToBeReCreatedAutomaticallyQuestionText() As String
            Get
                Return ResourceManager.GetString("Value12InStationContainsItemsSoMustHaveDescriptionDoYouWantToBeReCreatedAutomaticallyQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} already in list attributes to add to this item.
        '''</summary>
        Friend ReadOnly Property ValueAlreadyInListAttributesToAddToThisItemText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListAttributesToAddToThisItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} already in list attributes to remove from this item.
        '''</summary>
        Friend ReadOnly Property ValueAlreadyInListAttributesToRemoveFromThisItemText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListAttributesToRemoveFromThisItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} already in list of required attributes.
        '''</summary>
        Friend ReadOnly Property ValueAlreadyInListOfRequiredAttributesText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListOfRequiredAttributesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} already in list of source categories.
        '''</summary>
        Friend ReadOnly Property ValueAlreadyInListOfSourceCategoriesText() As String
            Get
                Return ResourceManager.GetString("ValueAlreadyInListOfSourceCategoriesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} category kicks shuffles {1}.
        '''</summary>
        Friend ReadOnly Property ValueCategoryKicksShufflesText() As String
            Get
                Return ResourceManager.GetString("ValueCategoryKicksShufflesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} clock assignment sets were imported.
        '''</summary>
        Friend ReadOnly Property ValueClockAssignmentSetsWereImportedText() As String
            Get
                Return ResourceManager.GetString("ValueClockAssignmentSetsWereImportedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} clock rules and {1} global rules.
        '''</summary>
        Friend ReadOnly Property ValueClockRulesAndValueGlobalRulesText() As String
            Get
                Return ResourceManager.GetString("ValueClockRulesAndValueGlobalRulesText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} clocks were imported.
        '''</summary>
        Friend ReadOnly Property ValueClocksWereImportedText() As String
            Get
                Return ResourceManager.GetString("ValueClocksWereImportedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} days ahead.
        '''</summary>
        Friend ReadOnly Property ValueDaysAheadText() As String
            Get
                Return ResourceManager.GetString("ValueDaysAheadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} days prior.
        '''</summary>
        Friend ReadOnly Property ValueDaysPriorText() As String
            Get
                Return ResourceManager.GetString("ValueDaysPriorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} errors in {1} items appended.
        '''</summary>
        Friend ReadOnly Property ValueErrorsInValueItemsAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueErrorsInValueItemsAppendedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} hours ahead.
        '''</summary>
        Friend ReadOnly Property ValueHoursAheadText() As String
            Get
                Return ResourceManager.GetString("ValueHoursAheadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} hours prior.
        '''</summary>
        Friend ReadOnly Property ValueHoursPriorText() As String
            Get
                Return ResourceManager.GetString("ValueHoursPriorText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} in {1} hyphen.
        '''</summary>
        Friend ReadOnly Property ValueInValueHyphenText() As String
            Get
                Return ResourceManager.GetString("ValueInValueHyphenText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} items will be overwritten appended.
        '''</summary>
        Friend ReadOnly Property ValueItemsWillBeOverwrittenAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillBeOverwrittenAppendedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} items will import.
        '''</summary>
        Friend ReadOnly Property ValueItemsWillImportText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} items will not import appended.
        '''</summary>
        Friend ReadOnly Property ValueItemsWillNotImportAppendedText() As String
            Get
                Return ResourceManager.GetString("ValueItemsWillNotImportAppendedText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} of count clock assignment sets did not import {1}.
        '''</summary>
        Friend ReadOnly Property ValueOfCountClockAssignmentSetsDidNotImportText() As String
            Get
                Return ResourceManager.GetString("ValueOfCountClockAssignmentSetsDidNotImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} of count clocks did not import {1}.
        '''</summary>
        Friend ReadOnly Property ValueOfCountClocksDidNotImportText() As String
            Get
                Return ResourceManager.GetString("ValueOfCountClocksDidNotImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to {0} set as default you delete this then you must select new default or myriad schedule may not schedule as expected question {1} {2}.
        '''</summary>
        Friend ReadOnly Property ValueSetAsDefaultYouDeleteThisThenYouMustSelectNewDefaultOrMyriadScheduleMayNotScheduleAsExpectedQuestionText() As String
            Get
                Return ResourceManager.GetString("ValueSetAsDefaultYouDeleteThisThenYouMustSelectNewDefaultOrMyriadScheduleMayNotScheduleAsExpectedQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Version.
        '''</summary>
        Friend ReadOnly Property VersionText() As String
            Get
                Return ResourceManager.GetString("VersionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Virtual category selection criteria.
        '''</summary>
        Friend ReadOnly Property VirtualCategorySelectionCriteriaText() As String
            Get
                Return ResourceManager.GetString("VirtualCategorySelectionCriteriaText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning hour {0} has been edited are you sure you want to continue question {1}.
        '''</summary>
        Friend ReadOnly Property WarningHourValueHasBeenEditedAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningHourValueHasBeenEditedAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning you have not selected any song categories to use are you sure you want to continue question.
        '''</summary>
        Friend ReadOnly Property WarningYouHaveNotSelectedAnySongCategoriesToUseAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningYouHaveNotSelectedAnySongCategoriesToUseAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warning you have not set minimum total duration so you will likely only get single item are you sure you want to continue question.
        '''</summary>
        Friend ReadOnly Property WarningYouHaveNotSetMinimumTotalDurationSoYouWillLikelyOnlyGetSingleItemAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningYouHaveNotSetMinimumTotalDurationSoYouWillLikelyOnlyGetSingleItemAreYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to What do you want to call this copy question.
        '''</summary>
        Friend ReadOnly Property WhatDoYouWantToCallThisCopyQuestionText() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisCopyQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to What do you want to call this preset question.
        '''</summary>
        Friend ReadOnly Property WhatDoYouWantToCallThisPresetQuestion() As String
            Get
                Return ResourceManager.GetString("WhatDoYouWantToCallThisPresetQuestion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to When copying log to same station destination time period cannot intersect with source time period.
        '''</summary>
        Friend ReadOnly Property WhenCopyingLogToSameStationDestinationTimePeriodCannotIntersectWithSourceTimePeriodText() As String
            Get
                Return ResourceManager.GetString("WhenCopyingLogToSameStationDestinationTimePeriodCannotIntersectWithSourceTimePeriodText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Word count.
        '''</summary>
        Friend ReadOnly Property WordCountText() As String
            Get
                Return ResourceManager.GetString("WordCountText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot add any more attributes to add to item {0}.
        '''</summary>
        Friend ReadOnly Property YouCannotAddAnyMoreAttributesToAddToItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnyMoreAttributesToAddToItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot add any more attributes to remove from item {0}.
        '''</summary>
        Friend ReadOnly Property YouCannotAddAnyMoreAttributesToRemoveFromItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddAnyMoreAttributesToRemoveFromItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot copy from this station to itself.
        '''</summary>
        Friend ReadOnly Property YouCannotCopyFromThisStationToItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotCopyFromThisStationToItselfText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot edit settings for this station because its a child station so sharess settings need to edit settings for that station instead {0} {1}.
        '''</summary>
        Friend ReadOnly Property YouCannotEditSettingsForThisStationBecauseItsAChildStationSoSharessSettingsNeedToEditSettingsForThatStationInsteadText() As String
            Get
                Return ResourceManager.GetString("YouCannotEditSettingsForThisStationBecauseItsAChildStationSoSharessSettingsNeedToEditSettingsForThatStationInsteadText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot open deleted items you need to restore them first or create copy them.
        '''</summary>
        Friend ReadOnly Property YouCannotOpenDeletedItemsYouNeedToRestoreThemFirstOrCreateCopyThemText() As String
            Get
                Return ResourceManager.GetString("YouCannotOpenDeletedItemsYouNeedToRestoreThemFirstOrCreateCopyThemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot remove {0} {1} {2} {3} from database because currently in use by items {4}.
        '''</summary>
        Friend ReadOnly Property YouCannotRemove0123FromDatabaseBecauseCurrentlyInUseByItemsText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemove0123FromDatabaseBecauseCurrentlyInUseByItemsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot remove last range.
        '''</summary>
        Friend ReadOnly Property YouCannotRemoveLastRangeText() As String
            Get
                Return ResourceManager.GetString("YouCannotRemoveLastRangeText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot reset dates for default item.
        '''</summary>
        Friend ReadOnly Property YouCannotResetDatesForDefaultItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotResetDatesForDefaultItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You cannot set dates for default item.
        '''</summary>
        Friend ReadOnly Property YouCannotSetDatesForDefaultItemText() As String
            Get
                Return ResourceManager.GetString("YouCannotSetDatesForDefaultItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You either need to assign some clocks into clock assignment window or enable log import in database settings before can schedule {0}.
        '''</summary>
        Friend ReadOnly Property YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanScheduleText() As String
            Get
                Return ResourceManager.GetString("YouEitherNeedToAssignSomeClocksIntoClockAssignmentWindowOrEnableLogImportInDatabaseSettingsBeforeCanScheduleText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have made changes to clock are you sure you want to cancel lose these changes question.
        '''</summary>
        Friend ReadOnly Property YouHaveMadeChangesToClockAreYouSureYouWantToCancelLoseTheseChangesQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveMadeChangesToClockAreYouSureYouWantToCancelLoseTheseChangesQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have not selected any link categories to use.
        '''</summary>
        Friend ReadOnly Property YouHaveNotSelectedAnyLinkCategoriesToUseText() As String
            Get
                Return ResourceManager.GetString("YouHaveNotSelectedAnyLinkCategoriesToUseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You have turned on option for each station to have own category tags you want existing attribute names copied to all stations for each media item in every existing station as well question {0}.
        '''</summary>
        Friend ReadOnly Property YouHaveTurnedOnOptionForEachStationToHaveOwnCategoryTagsYouWantExistingAttributeNamesCopiedToAllStationsForEachMediaItemInEveryExistingStationAsWellQuestionText() As String
            Get
                Return ResourceManager.GetString("YouHaveTurnedOnOptionForEachStationToHaveOwnCategoryTagsYouWantExistingAttributeNamesCopiedToAllStationsForEachMediaItemInEveryExistingStationAsWellQuestionText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must assign media item to news media clock entry.
        '''</summary>
        Friend ReadOnly Property YouMustAssignMediaItemToNewsMediaClockEntryText() As String
            Get
                Return ResourceManager.GetString("YouMustAssignMediaItemToNewsMediaClockEntryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter description for this future move.
        '''</summary>
        Friend ReadOnly Property YouMustEnterDescriptionForThisFutureMoveText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterDescriptionForThisFutureMoveText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter id in format albumid tracknumber for example 123451 meaning track {1} on album 12345.
        '''</summary>
        Friend ReadOnly Property YouMustEnterIdInFormatAlbumidTracknumberForExample123451MeaningTrack1OnAlbum12345Text() As String
            Get
                Return ResourceManager.GetString("YouMustEnterIdInFormatAlbumidTracknumberForExample123451MeaningTrack1OnAlbum12345Text", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter location to export log files to.
        '''</summary>
        Friend ReadOnly Property YouMustEnterLocationToExportLogFilesToText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterLocationToExportLogFilesToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter message to post to social media networks.
        '''</summary>
        Friend ReadOnly Property YouMustEnterMessageToPostToSocialMediaNetworksText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterMessageToPostToSocialMediaNetworksText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter name for this clock.
        '''</summary>
        Friend ReadOnly Property YouMustEnterNameForThisClockText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForThisClockText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter new name for this clock assignment set.
        '''</summary>
        Friend ReadOnly Property YouMustEnterNewNameForThisClockAssignmentSetText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNewNameForThisClockAssignmentSetText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter new name for this item.
        '''</summary>
        Friend ReadOnly Property YouMustEnterNewNameForThisItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNewNameForThisItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter valid media id for finish with item.
        '''</summary>
        Friend ReadOnly Property YouMustEnterValidMediaIdForFinishWithItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidMediaIdForFinishWithItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must enter valid media id for start with item.
        '''</summary>
        Friend ReadOnly Property YouMustEnterValidMediaIdForStartWithItemText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterValidMediaIdForStartWithItemText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select an existing clock to use.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAnExistingClockToUseText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAnExistingClockToUseText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select at least one category attribute to add or remove.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAtLeastOneCategoryAttributeToAddOrRemoveText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneCategoryAttributeToAddOrRemoveText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select at least one group to add or update from list.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAtLeastOneGroupToAddOrUpdateFromListText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneGroupToAddOrUpdateFromListText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select at least one move trigger date or plays.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAtLeastOneMoveTriggerDateOrPlaysText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneMoveTriggerDateOrPlaysText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select at least one social media network or destination to post this message to.
        '''</summary>
        Friend ReadOnly Property YouMustSelectAtLeastOneSocialMediaNetworkOrDestinationToPostThisMessageToText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectAtLeastOneSocialMediaNetworkOrDestinationToPostThisMessageToText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select hardware line.
        '''</summary>
        Friend ReadOnly Property YouMustSelectHardwareLineText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectHardwareLineText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must select station for this future move.
        '''</summary>
        Friend ReadOnly Property YouMustSelectStationForThisFutureMoveText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectStationForThisFutureMoveText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need to select at least {1} source category to be included in virtual category.
        '''</summary>
        Friend ReadOnly Property YouNeedToSelectAtLeast1SourceCategoryToBeIncludedInVirtualCategoryText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSelectAtLeast1SourceCategoryToBeIncludedInVirtualCategoryText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You need to select items you want to download import.
        '''</summary>
        Friend ReadOnly Property YouNeedToSelectItemsYouWantToDownloadImportText() As String
            Get
                Return ResourceManager.GetString("YouNeedToSelectItemsYouWantToDownloadImportText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your adverts have been removed using selected options.
        '''</summary>
        Friend ReadOnly Property YourAdvertsHaveBeenRemovedUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourAdvertsHaveBeenRemovedUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your CSV file has been written to {0}.
        '''</summary>
        Friend ReadOnly Property YourCSVFileHasBeenWrittenToValueText() As String
            Get
                Return ResourceManager.GetString("YourCSVFileHasBeenWrittenToValueText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your hours have been unscheduled using selected options.
        '''</summary>
        Friend ReadOnly Property YourHoursHaveBeenUnscheduledUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourHoursHaveBeenUnscheduledUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your logs have been sent using selected options.
        '''</summary>
        Friend ReadOnly Property YourLogsHaveBeenSentUsingSelectedOptionsText() As String
            Get
                Return ResourceManager.GetString("YourLogsHaveBeenSentUsingSelectedOptionsText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Table name.
        '''</summary>
        Friend ReadOnly Property TableNameText() As String
            Get
                Return ResourceManager.GetString("TableNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Index name.
        '''</summary>
        Friend ReadOnly Property IndexNameText() As String
            Get
                Return ResourceManager.GetString("IndexNameText", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Fragmentation.
        '''</summary>
        Friend ReadOnly Property FragmentationText() As String
            Get
                Return ResourceManager.GetString("FragmentationText", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
