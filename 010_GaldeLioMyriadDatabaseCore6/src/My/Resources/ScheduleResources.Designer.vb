Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Public Class ScheduleResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.ScheduleResources", GetType(ScheduleResources).Assembly)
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
        
        Public Shared ReadOnly Property AbsoluteTimeClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("AbsoluteTimeClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AdvertClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("AdvertClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowAdvertsFromAnyCategoryText() As String
            Get
                Return ResourceManager.GetString("AllowAdvertsFromAnyCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowItemsToBeAutomaticallyScheduledText() As String
            Get
                Return ResourceManager.GetString("AllowItemsToBeAutomaticallyScheduledText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AllowReplaceWithListenerRequestText() As String
            Get
                Return ResourceManager.GetString("AllowReplaceWithListenerRequestText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AnyAdvertBracketsText() As String
            Get
                Return ResourceManager.GetString("AnyAdvertBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property AutoHookClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("AutoHookClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property BasicMediaItemClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("BasicMediaItemClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanBeAutofadedText() As String
            Get
                Return ResourceManager.GetString("CanBeAutofadedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanBeAutoFadedToolTipText() As String
            Get
                Return ResourceManager.GetString("CanBeAutoFadedToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanBeDroppedText() As String
            Get
                Return ResourceManager.GetString("CanBeDroppedText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CanBeDroppedToolTipText() As String
            Get
                Return ResourceManager.GetString("CanBeDroppedToolTipText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("ClockClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ClockNameText() As String
            Get
                Return ResourceManager.GetString("ClockNameText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property CommandClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("CommandClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ConvertThisToLiveAutohookPopulateWithItemsText() As String
            Get
                Return ResourceManager.GetString("ConvertThisToLiveAutohookPopulateWithItemsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Droppable() As String
            Get
                Return ResourceManager.GetString("Droppable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EditAdvertBreakWindowTitleText() As String
            Get
                Return ResourceManager.GetString("EditAdvertBreakWindowTitleText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property EstimatedBreakDurationToUseInTheClockEditorText() As String
            Get
                Return ResourceManager.GetString("EstimatedBreakDurationToUseInTheClockEditorText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property Fadable() As String
            Get
                Return ResourceManager.GetString("Fadable", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property GapTimeClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("GapTimeClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HardwareClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("HardwareClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property HourStartClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("HourStartClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LimitMaxDurOfAdBreakColonText() As String
            Get
                Return ResourceManager.GetString("LimitMaxDurOfAdBreakColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LimitMaxNumAdsInABreakColonText() As String
            Get
                Return ResourceManager.GetString("LimitMaxNumAdsInABreakColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property LinkClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("LinkClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListClockAssignmentSetsValueText() As String
            Get
                Return ResourceManager.GetString("ListClockAssignmentSetsValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ListClocksValueText() As String
            Get
                Return ResourceManager.GetString("ListClocksValueText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaximumNumberOfAdvertsInBreakText() As String
            Get
                Return ResourceManager.GetString("MaximumNumberOfAdvertsInBreakText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MaxListenerRequestAgeText() As String
            Get
                Return ResourceManager.GetString("MaxListenerRequestAgeText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleAdvertBreakSettingsText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleAdvertBreakSettingsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleAdvertCategorySelectionText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleAdvertCategorySelectionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property MyriadScheduleNowAlwaysUsesDeckBasedSchedulingText() As String
            Get
                Return ResourceManager.GetString("MyriadScheduleNowAlwaysUsesDeckBasedSchedulingText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsBulletinClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("NewsBulletinClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsMediaClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("NewsMediaClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property NewsStoryClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("NewsStoryClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property OnlyAllowAdvertsFromThisSpecificCategoryText() As String
            Get
                Return ResourceManager.GetString("OnlyAllowAdvertsFromThisSpecificCategoryText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ResetTimeClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("ResetTimeClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ScriptClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("ScriptClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowClockNameColonText() As String
            Get
                Return ResourceManager.GetString("ShowClockNameColonText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property ShowInformationClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("ShowInformationClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SocialClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("SocialClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SoftTimeClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("SoftTimeClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SongClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("SongClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitAdvertClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("SplitAdvertClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property SplitGroupClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("SplitGroupClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property StationRulesClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("StationRulesClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property UsedToEstimateClockTimesWithBracketsText() As String
            Get
                Return ResourceManager.GetString("UsedToEstimateClockTimesWithBracketsText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property VoiceLinkClockItemDescriptionText() As String
            Get
                Return ResourceManager.GetString("VoiceLinkClockItemDescriptionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property WouldYouLikeClockItemsToBeAutomaticallyCreatedForYouBasedOnGoalsQuestionText() As String
            Get
                Return ResourceManager.GetString("WouldYouLikeClockItemsToBeAutomaticallyCreatedForYouBasedOnGoalsQuestionText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouCannotAddThisClockToItselfText() As String
            Get
                Return ResourceManager.GetString("YouCannotAddThisClockToItselfText", resourceCulture)
            End Get
        End Property
        
        Public Shared ReadOnly Property YouMustSelectClockText() As String
            Get
                Return ResourceManager.GetString("YouMustSelectClockText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
