Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class RuleResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.RuleResources", GetType(RuleResources).Assembly)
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
        
        Public Shared ReadOnly Property AddingNewStationRules0ToDatabaseText() As String
            Get
                Return ResourceManager.GetString("AddingNewStationRules0ToDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AddRuleTooltip() As String
            Get
                Return ResourceManager.GetString("AddRuleTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlbumAlreadyScheduledToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("AlbumAlreadyScheduledToPlayWithinColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowThisRuleToBeBrokenNoItemsCanBeChosenText() As String
            Get
                Return ResourceManager.GetString("AllowThisRuleToBeBrokenNoItemsCanBeChosenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidClockRuleInformationHasBeenSuccessfullyImportedIntoValueStationRulesText() As String
            Get
                Return ResourceManager.GetString("AllValidClockRuleInformationHasBeenSuccessfullyImportedIntoValueStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidClockRulesHaveBeenSuccessfullyImportedAsNewStationRulesText() As String
            Get
                Return ResourceManager.GetString("AllValidClockRulesHaveBeenSuccessfullyImportedAsNewStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllValidGlobalRulesHaveBeenSuccessfullyImportedAsNewStationRulesText() As String
            Get
                Return ResourceManager.GetString("AllValidGlobalRulesHaveBeenSuccessfullyImportedAsNewStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AlreadyStationRulesSetCalledValueSoWillNotBeImportedContinueWithProcessQuestionText() As String
            Get
                Return ResourceManager.GetString("AlreadyStationRulesSetCalledValueSoWillNotBeImportedContinueWithProcessQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportAllClockRulesSetsFromValueEachAutotrackClockRulesSetWillBeMergedWithCopyAutotrackDefaultGlobalRulesSavedAsNewStationRulesSetText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportAllClockRulesSetsFromValueEachAutotrackClockRulesSetWillBeM" &
                        "ergedWithCopyAutotrackDefaultGlobalRulesSavedAsNewStationRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportDefaultGlobalRulesFrom0Text() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportDefaultGlobalRulesFrom0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToImportWeightingsEtcFromValueCombineThemWithRulesFromValueText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToImportWeightingsEtcFromValueCombineThemWithRulesFromValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AreYouSureYouWantToResetRulesThisWillRemoveAllCurrentSettingsReplaceWithNewSetRulesAllSetToTheirDefaultValuesText() As String
            Get
                Return ResourceManager.GetString("AreYouSureYouWantToResetRulesThisWillRemoveAllCurrentSettingsReplaceWithNewSetRulesA" &
                        "llSetToTheirDefaultValuesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ArtistAlreadyScheduledToPlayWithinColonText() As String
            Get
                Return ResourceManager.GetString("ArtistAlreadyScheduledToPlayWithinColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AvailableRulesText() As String
            Get
                Return ResourceManager.GetString("AvailableRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasedOnWeightingsSetInSelectedStationRulesWithBracketsText() As String
            Get
                Return ResourceManager.GetString("BasedOnWeightingsSetInSelectedStationRulesWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BreakableText() As String
            Get
                Return ResourceManager.GetString("BreakableText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ByChangingRulesDuringClockAnyCategoryGoalsAchievementsAboveNewRuleAreResetText() As String
            Get
                Return ResourceManager.GetString("ByChangingRulesDuringClockAnyCategoryGoalsAchievementsAboveNewRuleAreResetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CannotEditChildStationRulesErrorText() As String
            Get
                Return ResourceManager.GetString("CannotEditChildStationRulesErrorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryCouldNotBeChosenDueToMinMaxSepOrFollowRulesText() As String
            Get
                Return ResourceManager.GetString("CategoryCouldNotBeChosenDueToMinMaxSepOrFollowRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategoryRulesText() As String
            Get
                Return ResourceManager.GetString("CategoryRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CategorySearchDepthRuleSetColonText() As String
            Get
                Return ResourceManager.GetString("CategorySearchDepthRuleSetColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CheckingSchedulingRulesForMediaItem0Text() As String
            Get
                Return ResourceManager.GetString("CheckingSchedulingRulesForMediaItem0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CopySelectedRulesTooltip() As String
            Get
                Return ResourceManager.GetString("CopySelectedRulesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreateNewSetStationRulesBasedOnThisClocksSettingsText() As String
            Get
                Return ResourceManager.GetString("CreateNewSetStationRulesBasedOnThisClocksSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatesNewStationRulesSetBasedOnSelectedAutotrackClockRulesSetSelectedGlobalRulesSetText() As String
            Get
                Return ResourceManager.GetString("CreatesNewStationRulesSetBasedOnSelectedAutotrackClockRulesSetSelectedGlobalRulesSetT" &
                        "ext", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingSqlCommandToReadStationRulesGuidFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadStationRulesGuidFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingSqlCommandToReadStationRulesNameFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadStationRulesNameFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CreatingSqlCommandToReadStationRulesReferenceFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("CreatingSqlCommandToReadStationRulesReferenceFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultClockRulesNotSetInMyriadV4SeDatabaseSoRulesCannotBeImportedText() As String
            Get
                Return ResourceManager.GetString("DefaultClockRulesNotSetInMyriadV4SeDatabaseSoRulesCannotBeImportedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DefaultItemSelectionRulesColonText() As String
            Get
                Return ResourceManager.GetString("DefaultItemSelectionRulesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingRulesForClock0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingRulesForClock0FromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DeletingStationrulesForFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("DeletingStationrulesForFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property DisplayingTopRuleFailsReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingTopRuleFailsReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditRulesText() As String
            Get
                Return ResourceManager.GetString("EditRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditRuleText() As String
            Get
                Return ResourceManager.GetString("EditRuleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditRuleTooltip() As String
            Get
                Return ResourceManager.GetString("EditRuleTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditRuleValueColonText() As String
            Get
                Return ResourceManager.GetString("EditRuleValueColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditSelectedStationRulesSetText() As String
            Get
                Return ResourceManager.GetString("EditSelectedStationRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditStationRulesText() As String
            Get
                Return ResourceManager.GetString("EditStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EvenYouLaterSpecifyAnotherStationRulesItemToSwitchBackToSameRulesUsedAtTopClockPreviousAchievementsAtTopHourWillNotBeUsedText() As String
            Get
                Return ResourceManager.GetString("EvenYouLaterSpecifyAnotherStationRulesItemToSwitchBackToSameRulesUsedAtTopClockPreviou" &
                        "sAchievementsAtTopHourWillNotBeUsedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FailedToDeleteStationRule0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("FailedToDeleteStationRule0FromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property FollowingAreMinimumMaximumInRowNotHowManyPerHourColonText() As String
            Get
                Return ResourceManager.GetString("FollowingAreMinimumMaximumInRowNotHowManyPerHourColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ForExampleYouMayHaveGoalsSetToAimFor60Pop40RockAtStartHourTheseWillBeUsedUntilRuleChangeText() As String
            Get
                Return ResourceManager.GetString("ForExampleYouMayHaveGoalsSetToAimFor60Pop40RockAtStartHourTheseWillBeUsedUntilRuleCha" &
                        "ngeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadAllStationRuleInformationForStationText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadAllStationRuleInformationForStationTex" &
                        "t", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingAnAsynchronousConnectionToDatabaseToReadStationRuleInformationForForStationText() As String
            Get
                Return ResourceManager.GetString("GettingAnAsynchronousConnectionToDatabaseToReadStationRuleInformationForForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingConnectionToDatabaseToRead0Rules1ForStation2Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToRead0Rules1ForStation2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GettingConnectionToDatabaseToSetNewDefaultStationrulesForStation0Text() As String
            Get
                Return ResourceManager.GetString("GettingConnectionToDatabaseToSetNewDefaultStationrulesForStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportAllAutotrackClockRulesSetsCombinedWithCopyRulesFromDefaultAutotrackGlobalRulesSetText() As String
            Get
                Return ResourceManager.GetString("ImportAllAutotrackClockRulesSetsCombinedWithCopyRulesFromDefaultAutotrackGlobalRulesSe" &
                        "tText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportClockGlobalRulesPairText() As String
            Get
                Return ResourceManager.GetString("ImportClockGlobalRulesPairText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportClockRulesFromAnAutotrackDatabaseIntoExistingStationRulesText() As String
            Get
                Return ResourceManager.GetString("ImportClockRulesFromAnAutotrackDatabaseIntoExistingStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportClockRulesFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportClockRulesFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportClockRulesText() As String
            Get
                Return ResourceManager.GetString("ImportClockRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportDefaultGlobalRulesSetFromAutotrackV4IntoDefaultRulesForEachCategoryTooltip() As String
            Get
                Return ResourceManager.GetString("ImportDefaultGlobalRulesSetFromAutotrackV4IntoDefaultRulesForEachCategoryTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ImportGlobalRulesFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ImportGlobalRulesFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property InheritDefaultCategoryStationRulesText() As String
            Get
                Return ResourceManager.GetString("InheritDefaultCategoryStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeatureText() As String
            Get
                Return ResourceManager.GetString("LinkCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeatur" &
                        "eText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkHasOneFollowingTagsThenWillBeRejectedMaxInRowHasBeenReachedColonText() As String
            Get
                Return ResourceManager.GetString("LinkHasOneFollowingTagsThenWillBeRejectedMaxInRowHasBeenReachedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListAllClocksWithStationRulesInformationText() As String
            Get
                Return ResourceManager.GetString("ListAllClocksWithStationRulesInformationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListStationRulesValueText() As String
            Get
                Return ResourceManager.GetString("ListStationRulesValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveSelectedRuleDownTooltip() As String
            Get
                Return ResourceManager.GetString("MoveSelectedRuleDownTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MoveSelectedRuleUpTooltip() As String
            Get
                Return ResourceManager.GetString("MoveSelectedRuleUpTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadShouldSearchThroughFirstColonText() As String
            Get
                Return ResourceManager.GetString("MyriadShouldSearchThroughFirstColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NeverAllowThisRuleToBeBrokenText() As String
            Get
                Return ResourceManager.GetString("NeverAllowThisRuleToBeBrokenText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoStationrulesObjectText() As String
            Get
                Return ResourceManager.GetString("NoStationrulesObjectText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NoteThisCanAffectSchedulingPerformanceYouHaveComplexRulesText() As String
            Get
                Return ResourceManager.GetString("NoteThisCanAffectSchedulingPerformanceYouHaveComplexRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberDaysEarlierAfterFromText() As String
            Get
                Return ResourceManager.GetString("NumberDaysEarlierAfterFromText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NumberPlaysToConsiderText() As String
            Get
                Return ResourceManager.GetString("NumberPlaysToConsiderText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyShowAvailableRulesText() As String
            Get
                Return ResourceManager.GetString("OnlyShowAvailableRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStationRulesGuidText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStationRulesGuidText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStationRulesNameText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStationRulesNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadStationRulesReferenceText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadStationRulesReferenceText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OpeningConnectionToDatabaseToReadTopRuleFailDetailsText() As String
            Get
                Return ResourceManager.GetString("OpeningConnectionToDatabaseToReadTopRuleFailDetailsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverrideCategoryGoalsEnableChangesToKeyCategoryRuleSettingsText() As String
            Get
                Return ResourceManager.GetString("OverrideCategoryGoalsEnableChangesToKeyCategoryRuleSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OverrideTheseSpecificRulesFromSelectedSetToUseTheseValuesColonText() As String
            Get
                Return ResourceManager.GetString("OverrideTheseSpecificRulesFromSelectedSetToUseTheseValuesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property PasteRulesTooltip() As String
            Get
                Return ResourceManager.GetString("PasteRulesTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Reading0CategoryRulesForClock1Text() As String
            Get
                Return ResourceManager.GetString("Reading0CategoryRulesForClock1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Reading0Rules1ForStation2Text() As String
            Get
                Return ResourceManager.GetString("Reading0Rules1ForStation2Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingAllStationRuleInformationForStationText() As String
            Get
                Return ResourceManager.GetString("ReadingAllStationRuleInformationForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingClockRulesFromMyriadV4SeDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingClockRulesFromMyriadV4SeDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingDefaultStationRulesFor0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultStationRulesFor0FromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingDefaultStationRulesReferenceFor0FromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingDefaultStationRulesReferenceFor0FromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingRulesForStationRules0Text() As String
            Get
                Return ResourceManager.GetString("ReadingRulesForStationRules0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationRuleInformationWithName0ForStation1Text() As String
            Get
                Return ResourceManager.GetString("ReadingStationRuleInformationWithName0ForStation1Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationRules0Text() As String
            Get
                Return ResourceManager.GetString("ReadingStationRules0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationRulesGuidFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationRulesGuidFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationRulesNameFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationRulesNameFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingStationRulesReferenceFromDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingStationRulesReferenceFromDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ReadingTopRuleFailItemsFromStationDatabaseText() As String
            Get
                Return ResourceManager.GetString("ReadingTopRuleFailItemsFromStationDatabaseText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RefreshListStationRulesText() As String
            Get
                Return ResourceManager.GetString("RefreshListStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemoveRuleTooltip() As String
            Get
                Return ResourceManager.GetString("RemoveRuleTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RemovingExistingDefaultCategoryRulesForForStationText() As String
            Get
                Return ResourceManager.GetString("RemovingExistingDefaultCategoryRulesForForStationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResetAllRulesToDefaultTooltip() As String
            Get
                Return ResourceManager.GetString("ResetAllRulesToDefaultTooltip", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleCanBeBrokenRequiredText() As String
            Get
                Return ResourceManager.GetString("RuleCanBeBrokenRequiredText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleDescriptionColonText() As String
            Get
                Return ResourceManager.GetString("RuleDescriptionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleLinkAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleLinkAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleLinkHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleLinkLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleLinkLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleLinkLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleLinkLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleLinkNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleLinkNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleLinkSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleLinkSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleNameText() As String
            Get
                Return ResourceManager.GetString("RuleNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSettingsColonText() As String
            Get
                Return ResourceManager.GetString("RuleSettingsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSettingsText() As String
            Get
                Return ResourceManager.GetString("RuleSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RulesGoalsColonText() As String
            Get
                Return ResourceManager.GetString("RulesGoalsColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RulesName0Text() As String
            Get
                Return ResourceManager.GetString("RulesName0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumDriveTimeHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumDriveTimeHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumDriveTimeWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumDriveTimeWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumDriveTimeWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumDriveTimeWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongAlbumSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongAlbumSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistDriveTimeHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistDriveTimeHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistDriveTimeWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistDriveTimeWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistDriveTimeWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistDriveTimeWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupDriveTimeHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupDriveTimeHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupDriveTimeWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupDriveTimeWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupDriveTimeWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupDriveTimeWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistGroupSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistGroupSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongArtistSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongArtistSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongDriveTimeHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongDriveTimeHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongDriveTimeWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongDriveTimeWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongDriveTimeWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongDriveTimeWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleAdjacentDayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleAdjacentDayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleAdjacentDaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleAdjacentDaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleDriveTimeHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleDriveTimeHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleDriveTimeWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleDriveTimeWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleDriveTimeWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleDriveTimeWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleLastNextWeekdayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleLastNextWeekdayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleLastNextWeekdaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleLastNextWeekdaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleLastNextWeekendHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleLastNextWeekendHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleLastNextWeekendSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleLastNextWeekendSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleNearestPlayHourProtectionText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleNearestPlayHourProtectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleNearestPlaySeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleNearestPlaySeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleSongTitleSeparationText() As String
            Get
                Return ResourceManager.GetString("RuleSongTitleSeparationText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RulesReferenceColon0Text() As String
            Get
                Return ResourceManager.GetString("RulesReferenceColon0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RulesText() As String
            Get
                Return ResourceManager.GetString("RulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RulesWereNotImportedColonText() As String
            Get
                Return ResourceManager.GetString("RulesWereNotImportedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RuleText() As String
            Get
                Return ResourceManager.GetString("RuleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property RunTopRuleFailsReportText() As String
            Get
                Return ResourceManager.GetString("RunTopRuleFailsReportText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SchedulingInformationClocksRulesWithBracketsText() As String
            Get
                Return ResourceManager.GetString("SchedulingInformationClocksRulesWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectClockRulesSetText() As String
            Get
                Return ResourceManager.GetString("SelectClockRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedClockGlobalRuleSetPairHasBeenImportedAsNewStationRulesSetText() As String
            Get
                Return ResourceManager.GetString("SelectedClockGlobalRuleSetPairHasBeenImportedAsNewStationRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectedStationRulesValueCannotBeFoundPleaseRefreshDisplayTryAgainText() As String
            Get
                Return ResourceManager.GetString("SelectedStationRulesValueCannotBeFoundPleaseRefreshDisplayTryAgainText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SelectGlobalRulesSetText() As String
            Get
                Return ResourceManager.GetString("SelectGlobalRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SettingNewDefaultStationrulesForStation0Text() As String
            Get
                Return ResourceManager.GetString("SettingNewDefaultStationrulesForStation0Text", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText() As String
            Get
                Return ResourceManager.GetString("SongCategoryValueHasConflictsThatNeedToBeResolvedBeforeRulesCanBeSavedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeatureText() As String
            Get
                Return ResourceManager.GetString("SongCategoryValueHasFollowingRulesWhichAreOnlyAvailableForStationsWithScheduleProFeat" &
                        "ureText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongHasOneFollowingTagsThenWillBeRejectedMaxInRowHasBeenReachedColonText() As String
            Get
                Return ResourceManager.GetString("SongHasOneFollowingTagsThenWillBeRejectedMaxInRowHasBeenReachedColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRule0NotFoundText() As String
            Get
                Return ResourceManager.GetString("StationRule0NotFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesColonText() As String
            Get
                Return ResourceManager.GetString("StationRulesColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesCouldNotBeFoundText() As String
            Get
                Return ResourceManager.GetString("StationRulesCouldNotBeFoundText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesHasNotBeenNamedText() As String
            Get
                Return ResourceManager.GetString("StationRulesHasNotBeenNamedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesNameColonText() As String
            Get
                Return ResourceManager.GetString("StationRulesNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesSelectionColonText() As String
            Get
                Return ResourceManager.GetString("StationRulesSelectionColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesSetValueAlreadyExistsText() As String
            Get
                Return ResourceManager.GetString("StationRulesSetValueAlreadyExistsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesText() As String
            Get
                Return ResourceManager.GetString("StationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeDuringPreviousNextDaysText() As String
            Get
                Return ResourceManager.GetString("TimeRangeDuringPreviousNextDaysText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeDuringPreviousNextWeekdayText() As String
            Get
                Return ResourceManager.GetString("TimeRangeDuringPreviousNextWeekdayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeDuringPreviousNextWeekendDayText() As String
            Get
                Return ResourceManager.GetString("TimeRangeDuringPreviousNextWeekendDayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeForPreviousNextPlayDynamicDaypartingText() As String
            Get
                Return ResourceManager.GetString("TimeRangeForPreviousNextPlayDynamicDaypartingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeForPreviousNextPlayText() As String
            Get
                Return ResourceManager.GetString("TimeRangeForPreviousNextPlayText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property TimeRangeText() As String
            Get
                Return ResourceManager.GetString("TimeRangeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseCategoryRulesFromAsConfiguredInSelectedStationRulesSetText() As String
            Get
                Return ResourceManager.GetString("UseCategoryRulesFromAsConfiguredInSelectedStationRulesSetText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseDefaultStationRulesWithBracketsText() As String
            Get
                Return ResourceManager.GetString("UseDefaultStationRulesWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UseStationsDefaultRulesText() As String
            Get
                Return ResourceManager.GetString("UseStationsDefaultRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueFollowRulesText() As String
            Get
                Return ResourceManager.GetString("ValueFollowRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueNoSpaceStationRulesText() As String
            Get
                Return ResourceManager.GetString("ValueNoSpaceStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ValueStationRulesText() As String
            Get
                Return ResourceManager.GetString("ValueStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VirtualCategoryRulesText() As String
            Get
                Return ResourceManager.GetString("VirtualCategoryRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WarningFollowingClocksAreUsingThisStationRulesSetWillBeResetToUseDefaultStationRulesAreYouSureYouWantToContinueQuestionText() As String
            Get
                Return ResourceManager.GetString("WarningFollowingClocksAreUsingThisStationRulesSetWillBeResetToUseDefaultStationRulesA" &
                        "reYouSureYouWantToContinueQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustEnterNameForThisSetStationRulesText() As String
            Get
                Return ResourceManager.GetString("YouMustEnterNameForThisSetStationRulesText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText() As String
            Get
                Return ResourceManager.GetString("YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSelectStationRulesSetText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectStationRulesSetText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Criteria header.
        '''</summary>
        Public Shared ReadOnly Property CriteriaHeaderText() As String
            Get
                Return ResourceManager.GetString("CriteriaHeaderText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Ok.
        '''</summary>
        Public Shared ReadOnly Property OkText() As String
            Get
                Return ResourceManager.GetString("OkText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
