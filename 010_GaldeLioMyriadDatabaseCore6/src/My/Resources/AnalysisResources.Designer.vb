Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class AnalysisResources
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.AnalysisResources", GetType(AnalysisResources).Assembly)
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
        

        '''<summary>
        '''  Looks up a localized string similar to Average advert break duration:.
        '''</summary>
        Public Shared ReadOnly Property AverageAdvertBreakDurationColonText() As String
            Get
                Return ResourceManager.GetString("AverageAdvertBreakDurationColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Considered tested items report for: {0}.
        '''</summary>
        Public Shared ReadOnly Property ConsideredTestedItemsReportForColonValueText() As String
            Get
                Return ResourceManager.GetString("ConsideredTestedItemsReportForColonValueText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Copyright report saved open in explorer prompt {0}.
        '''</summary>
        Public Shared ReadOnly Property CopyrightReportSavedOpenInExplorerPromptText() As String
            Get
                Return ResourceManager.GetString("CopyrightReportSavedOpenInExplorerPromptText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Displaying media statistics report error.
        '''</summary>
        Public Shared ReadOnly Property DisplayingMediaStatisticsReportErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingMediaStatisticsReportErrorText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Displaying most played report.
        '''</summary>
        Public Shared ReadOnly Property DisplayingMostPlayedReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingMostPlayedReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Displaying the copyright report {0}.
        '''</summary>
        Public Shared ReadOnly Property DisplayingTheCopyrightReportValueText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheCopyrightReportValueText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Displaying the schedule discrepancy report.
        '''</summary>
        Public Shared ReadOnly Property DisplayingTheScheduleDiscrepancyReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheScheduleDiscrepancyReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Displaying the scheduled log listener requests report.
        '''</summary>
        Public Shared ReadOnly Property DisplayingTheScheduledLogListenerRequestsReportText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheScheduledLogListenerRequestsReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Do you want to limit most played report to only items with specific category attribute question.
        '''</summary>
        Public Shared ReadOnly Property DoYouWantToLimitMostPlayedReportToOnlyItemsWithSpecificCategoryAttributeQuestionText() As String
            Get
                Return ResourceManager.GetString("DoYouWantToLimitMostPlayedReportToOnlyItemsWithSpecificCategoryAttributeQuestionText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Duration ai voice links:.
        '''</summary>
        Public Shared ReadOnly Property DurationAiVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("DurationAiVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Duration live stops:.
        '''</summary>
        Public Shared ReadOnly Property DurationLiveStopsColonText() As String
            Get
                Return ResourceManager.GetString("DurationLiveStopsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Live stop duration.
        '''</summary>
        Public Shared ReadOnly Property LiveStopDurationText() As String
            Get
                Return ResourceManager.GetString("LiveStopDurationText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Live stops summary:.
        '''</summary>
        Public Shared ReadOnly Property LiveStopsSummaryColonText() As String
            Get
                Return ResourceManager.GetString("LiveStopsSummaryColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Longest advert break {0}.
        '''</summary>
        Public Shared ReadOnly Property LongestAdvertBreak0Text() As String
            Get
                Return ResourceManager.GetString("LongestAdvertBreak0Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Most played item count question.
        '''</summary>
        Public Shared ReadOnly Property MostPlayedItemCountQuestionText() As String
            Get
                Return ResourceManager.GetString("MostPlayedItemCountQuestionText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Most played report.
        '''</summary>
        Public Shared ReadOnly Property MostPlayedReportText() As String
            Get
                Return ResourceManager.GetString("MostPlayedReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number {0} adverts:.
        '''</summary>
        Public Shared ReadOnly Property Number0AdvertsColonText() As String
            Get
                Return ResourceManager.GetString("Number0AdvertsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number {0} links:.
        '''</summary>
        Public Shared ReadOnly Property Number0LinksColonText() As String
            Get
                Return ResourceManager.GetString("Number0LinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number {0} split groups:.
        '''</summary>
        Public Shared ReadOnly Property Number0SplitGroupsColonText() As String
            Get
                Return ResourceManager.GetString("Number0SplitGroupsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number adverts:.
        '''</summary>
        Public Shared ReadOnly Property NumberAdvertsColonText() As String
            Get
                Return ResourceManager.GetString("NumberAdvertsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number ai voice links:.
        '''</summary>
        Public Shared ReadOnly Property NumberAiVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("NumberAiVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number breaks:.
        '''</summary>
        Public Shared ReadOnly Property NumberBreaksColonText() As String
            Get
                Return ResourceManager.GetString("NumberBreaksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number links:.
        '''</summary>
        Public Shared ReadOnly Property NumberLinksColonText() As String
            Get
                Return ResourceManager.GetString("NumberLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number live stops:.
        '''</summary>
        Public Shared ReadOnly Property NumberLiveStopsColonText() As String
            Get
                Return ResourceManager.GetString("NumberLiveStopsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number of adverts played {0}.
        '''</summary>
        Public Shared ReadOnly Property NumberOfAdvertsPlayedText() As String
            Get
                Return ResourceManager.GetString("NumberOfAdvertsPlayedText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number songs:.
        '''</summary>
        Public Shared ReadOnly Property NumberSongsColonText() As String
            Get
                Return ResourceManager.GetString("NumberSongsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Number split groups:.
        '''</summary>
        Public Shared ReadOnly Property NumberSplitGroupsColonText() As String
            Get
                Return ResourceManager.GetString("NumberSplitGroupsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Reading copyright report results.
        '''</summary>
        Public Shared ReadOnly Property ReadingCopyrightReportResultsText() As String
            Get
                Return ResourceManager.GetString("ReadingCopyrightReportResultsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run clock assignment report.
        '''</summary>
        Public Shared ReadOnly Property RunClockAssignmentReportText() As String
            Get
                Return ResourceManager.GetString("RunClockAssignmentReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run most played report.
        '''</summary>
        Public Shared ReadOnly Property RunMostPlayedReportText() As String
            Get
                Return ResourceManager.GetString("RunMostPlayedReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run scheduled log discrepancies report.
        '''</summary>
        Public Shared ReadOnly Property RunScheduledLogDiscrepanciesReportText() As String
            Get
                Return ResourceManager.GetString("RunScheduledLogDiscrepanciesReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run scheduled log hour information report.
        '''</summary>
        Public Shared ReadOnly Property RunScheduledLogHourInformationReportText() As String
            Get
                Return ResourceManager.GetString("RunScheduledLogHourInformationReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run scheduled log summary report.
        '''</summary>
        Public Shared ReadOnly Property RunScheduledLogSummaryReportText() As String
            Get
                Return ResourceManager.GetString("RunScheduledLogSummaryReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Run scheduled log warnings report.
        '''</summary>
        Public Shared ReadOnly Property RunScheduledLogWarningsReportText() As String
            Get
                Return ResourceManager.GetString("RunScheduledLogWarningsReportText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Schedule hour summary report: {0}.
        '''</summary>
        Public Shared ReadOnly Property ScheduleHourSummaryReportColonValueText() As String
            Get
                Return ResourceManager.GetString("ScheduleHourSummaryReportColonValueText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Scheduled log listener requests report title.
        '''</summary>
        Public Shared ReadOnly Property ScheduledLogListenerRequestsReportTitleText() As String
            Get
                Return ResourceManager.GetString("ScheduledLogListenerRequestsReportTitleText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Shortest advert break {0}.
        '''</summary>
        Public Shared ReadOnly Property ShortestAdvertBreak0Text() As String
            Get
                Return ResourceManager.GetString("ShortestAdvertBreak0Text", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Software version summary report for {0}:.
        '''</summary>
        Public Shared ReadOnly Property SoftwareVersionSummaryReportForValueColonText() As String
            Get
                Return ResourceManager.GetString("SoftwareVersionSummaryReportForValueColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There are no available copyright reports to be run.
        '''</summary>
        Public Shared ReadOnly Property ThereAreNoAvailableCopyrightReportsToBeRunText() As String
            Get
                Return ResourceManager.GetString("ThereAreNoAvailableCopyrightReportsToBeRunText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This report only shows software run in last 30 days for more information see locations tab in database settings.
        '''</summary>
        Public Shared ReadOnly Property ThisReportOnlyShowsSoftwareRunInLast30DaysForMoreInformationSeeLocationsTabInDatabaseSettingsText() As String
            Get
                Return ResourceManager.GetString("ThisReportOnlyShowsSoftwareRunInLast30DaysForMoreInformationSeeLocationsTabInDatabaseSettingsText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total duration ai voice links:.
        '''</summary>
        Public Shared ReadOnly Property TotalDurationAiVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationAiVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total duration all advert breaks:.
        '''</summary>
        Public Shared ReadOnly Property TotalDurationAllAdvertBreaksColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationAllAdvertBreaksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total duration live stops:.
        '''</summary>
        Public Shared ReadOnly Property TotalDurationLiveStopsColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationLiveStopsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total duration voice links:.
        '''</summary>
        Public Shared ReadOnly Property TotalDurationVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("TotalDurationVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total hour duration {0} to {1}:.
        '''</summary>
        Public Shared ReadOnly Property TotalHourDuration0To1ColonText() As String
            Get
                Return ResourceManager.GetString("TotalHourDuration0To1ColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total number ai voice links:.
        '''</summary>
        Public Shared ReadOnly Property TotalNumberAiVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("TotalNumberAiVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total number hours:.
        '''</summary>
        Public Shared ReadOnly Property TotalNumberHoursColonText() As String
            Get
                Return ResourceManager.GetString("TotalNumberHoursColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total number live stops:.
        '''</summary>
        Public Shared ReadOnly Property TotalNumberLiveStopsColonText() As String
            Get
                Return ResourceManager.GetString("TotalNumberLiveStopsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total number voice links:.
        '''</summary>
        Public Shared ReadOnly Property TotalNumberVoiceLinksColonText() As String
            Get
                Return ResourceManager.GetString("TotalNumberVoiceLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Total unscheduled items:.
        '''</summary>
        Public Shared ReadOnly Property TotalUnscheduledItemsColonText() As String
            Get
                Return ResourceManager.GetString("TotalUnscheduledItemsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Uncategorised adverts:.
        '''</summary>
        Public Shared ReadOnly Property UncategorisedAdvertsColonText() As String
            Get
                Return ResourceManager.GetString("UncategorisedAdvertsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Uncategorised links:.
        '''</summary>
        Public Shared ReadOnly Property UncategorisedLinksColonText() As String
            Get
                Return ResourceManager.GetString("UncategorisedLinksColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Uncategorised songs:.
        '''</summary>
        Public Shared ReadOnly Property UncategorisedSongsColonText() As String
            Get
                Return ResourceManager.GetString("UncategorisedSongsColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to {0} break duration:.
        '''</summary>
        Public Shared ReadOnly Property ValueBreakDurationColonText() As String
            Get
                Return ResourceManager.GetString("ValueBreakDurationColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Voice links summary:.
        '''</summary>
        Public Shared ReadOnly Property VoiceLinksSummaryColonText() As String
            Get
                Return ResourceManager.GetString("VoiceLinksSummaryColonText", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Writing copyright report to file {0}.
        '''</summary>
        Public Shared ReadOnly Property WritingCopyrightReportToFile0Text() As String
            Get
                Return ResourceManager.GetString("WritingCopyrightReportToFile0Text", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
