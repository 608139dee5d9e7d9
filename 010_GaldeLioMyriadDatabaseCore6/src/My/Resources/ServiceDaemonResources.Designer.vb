Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class ServiceDaemonResources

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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("GaldeLio.MyriadDatabaseCore6.ServiceDaemonResources", GetType(ServiceDaemonResources).Assembly)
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

        Public Shared ReadOnly Property CreateFirewallExceptionsForLocalMyriadDaemonsPromptText() As String
            Get
                Return ResourceManager.GetString("CreateFirewallExceptionsForLocalMyriadDaemonsPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CreateFirewallExceptionsForRESDaemonPromptText() As String
            Get
                Return ResourceManager.GetString("CreateFirewallExceptionsForRESDaemonPromptText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DaemonSoftwareOptionsColonText() As String
            Get
                Return ResourceManager.GetString("DaemonSoftwareOptionsColonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisplayingTheMyriadScheduledTasksErrorText() As String
            Get
                Return ResourceManager.GetString("DisplayingTheMyriadScheduledTasksErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementServiceConnectionSettingsText() As String
            Get
                Return ResourceManager.GetString("ManagementServiceConnectionSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementServiceControlMenuGroupText() As String
            Get
                Return ResourceManager.GetString("ManagementServiceControlMenuGroupText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementServiceMenuText() As String
            Get
                Return ResourceManager.GetString("ManagementServiceMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementServiceOn0Text() As String
            Get
                Return ResourceManager.GetString("ManagementServiceOn0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManagementServiceSettingsText() As String
            Get
                Return ResourceManager.GetString("ManagementServiceSettingsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ManuallyStartingTasksNotEnabledOnThisMyriadPlayoutManagementServiceText() As String
            Get
                Return ResourceManager.GetString("ManuallyStartingTasksNotEnabledOnThisMyriadPlayoutManagementServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MayNeedRestartManagementServiceForFirewallChangesText() As String
            Get
                Return ResourceManager.GetString("MayNeedRestartManagementServiceForFirewallChangesText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MixerManagerNotAvailableInDaemonsText() As String
            Get
                Return ResourceManager.GetString("MixerManagerNotAvailableInDaemonsText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MustSelectDatabaseToUseInManagementServiceSettingsWindowText() As String
            Get
                Return ResourceManager.GetString("MustSelectDatabaseToUseInManagementServiceSettingsWindowText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MyriadManagementServiceSettingsProfileText() As String
            Get
                Return ResourceManager.GetString("MyriadManagementServiceSettingsProfileText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PressTKeyToEnterMyriadTaskManagementEllipsisText() As String
            Get
                Return ResourceManager.GetString("PressTKeyToEnterMyriadTaskManagementEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartingMyriadManagementServiceErrorText() As String
            Get
                Return ResourceManager.GetString("RestartingMyriadManagementServiceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartingMyriadManagementServiceText() As String
            Get
                Return ResourceManager.GetString("RestartingMyriadManagementServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RestartTheManagementServiceMenuText() As String
            Get
                Return ResourceManager.GetString("RestartTheManagementServiceMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunAutoImporterDaemonText() As String
            Get
                Return ResourceManager.GetString("RunAutoImporterDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunOCPDaemonText() As String
            Get
                Return ResourceManager.GetString("RunOCPDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunRESDaemonText() As String
            Get
                Return ResourceManager.GetString("RunRESDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RunTheMyriadPlayoutDaemonText() As String
            Get
                Return ResourceManager.GetString("RunTheMyriadPlayoutDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SkippingResDaemonAsPerCommandLineRequestText() As String
            Get
                Return ResourceManager.GetString("SkippingResDaemonAsPerCommandLineRequestText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SpecifyMyriadDatabaseForManagementServiceText() As String
            Get
                Return ResourceManager.GetString("SpecifyMyriadDatabaseForManagementServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingAutoimporterDaemonText() As String
            Get
                Return ResourceManager.GetString("StartingAutoimporterDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingAutoimporterDaemonV0Text() As String
            Get
                Return ResourceManager.GetString("StartingAutoimporterDaemonV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingMyriadManagementServiceErrorText() As String
            Get
                Return ResourceManager.GetString("StartingMyriadManagementServiceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingMyriadManagementServiceText() As String
            Get
                Return ResourceManager.GetString("StartingMyriadManagementServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingOcpDaemonText() As String
            Get
                Return ResourceManager.GetString("StartingOcpDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingOcpDaemonV0Text() As String
            Get
                Return ResourceManager.GetString("StartingOcpDaemonV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingPlayoutDaemonText() As String
            Get
                Return ResourceManager.GetString("StartingPlayoutDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingPlayoutDaemonV0Text() As String
            Get
                Return ResourceManager.GetString("StartingPlayoutDaemonV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingResDaemonEllipsisText() As String
            Get
                Return ResourceManager.GetString("StartingResDaemonEllipsisText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingResDaemonText() As String
            Get
                Return ResourceManager.GetString("StartingResDaemonText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingResDaemonV0Text() As String
            Get
                Return ResourceManager.GetString("StartingResDaemonV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartingUtilityDaemonV0Text() As String
            Get
                Return ResourceManager.GetString("StartingUtilityDaemonV0Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartTheManagementServiceMenuText() As String
            Get
                Return ResourceManager.GetString("StartTheManagementServiceMenuText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StoppingMyriadManagementServiceErrorText() As String
            Get
                Return ResourceManager.GetString("StoppingMyriadManagementServiceErrorText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StoppingMyriadManagementServiceText() As String
            Get
                Return ResourceManager.GetString("StoppingMyriadManagementServiceText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StopTheManagementServiceMenuText() As String
            Get
                Return ResourceManager.GetString("StopTheManagementServiceMenuText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
